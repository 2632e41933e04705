/*
 * Holds the result of a recipe send: rmack, an error list with its count, plus rmspace, rcpstate
 * and rcpver, which only some senders fill. clear empties only the error list, so reuse after
 * clear keeps the other fields until a sender overwrites them. set_count allocates a fresh list
 * sized from the native error count, while add_error grows the list by one per error.
 */
using System;

namespace ObdeLia{
public class RecipeResponse: IDisposable {
    public int rmack = 0;
    public int count;
    public PrilavelObjError[] list;
    public uint rmspace = 0;
    public int rcpstate = 0;
    public string rcpver = "";

    private bool disposed = false;
    public RecipeResponse() {new_up();}
    public RecipeResponse(int ack)
        {rmack = ack; new_up();}
    ~RecipeResponse() {Dispose();PrilavelDebug.OutLogN(89, -1);}
    public void Dispose() {
        if(!disposed) {
            int i;

            // The loop is bounded by count, so a list that was never allocated while count is 0 is
            // not touched.
            for(i = 0; i < count;i++) {
                list[i].Dispose();
            }
            count = 0;

            GC.SuppressFinalize(this);
            disposed = true;
            PrilavelDebug.OutLogN(89, 0);
        }
    }
    void new_up() {PrilavelDebug.OutLogN(89, 1);}
    static public void reset_count() {PrilavelDebug.reset_trace_count(89);}
    static public int get_trace_count(ref int nc, ref int dc, ref int fc) 
        {return PrilavelDebug.get_trace_count(89, ref nc, ref dc, ref fc);}

    /// <summary>
    /// Frees each error object and shrinks the list to zero; rmack, rmspace, rcpstate and rcpver
    /// keep their values.
    /// </summary>
    public void clear() {
        int i;
        for(i = 0; i < count; i++)
            list[i].free();
        Array.Resize(ref list, 0);
        count = 0;
    }
    public void set_count(int count) {
        this.count = count;
        // Creates a new array of count empty slots, dropping any earlier list; e.g. set_count(3)
        // gives three null entries for copy_err_list to fill.
        list = new PrilavelObjError[this.count];
    }
    public void add_error(int code, string text) {
        // Array.Resize creates the array if list is null, so add_error works on a fresh response;
        // each call copies the existing entries.
        Array.Resize(ref list, count+1);
        list[count++] = new PrilavelObjError(code, text);
    }
    public void set_space(uint space) {
        rmspace = space;
    }
    public void set_state_version(int state, string version) {
        rcpstate = state; rcpver = version;
    }
}
}
