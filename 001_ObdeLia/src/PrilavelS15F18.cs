/*
 * Holds recipe section data that callers build up. RecipeSection keeps a named, growable array of
 * DshObjPara attributes. RecipeSectionResponse groups one main section (m_secnm), a list of
 * further sections, an error list and the header values set through set_init_info. Every array
 * grows by one slot per add call through Array.Resize, and its matching count field is kept equal
 * to the number of filled slots. clear empties the arrays for reuse, while Dispose releases
 * contained objects once; both types report construction, disposal and finalization to
 * PrilavelDebug under one fixed id per class.
 */
using System;

namespace ObdeLia{
public class RecipeSection: IDisposable {
    public DshObjPara[] attr_list;
    public string secnm = "";
    public int attr_count = 0;

    private bool disposed = false;
    public RecipeSection() {new_up();}
    public RecipeSection(string rcpsecnm)
        {secnm = rcpsecnm; new_up();}
    /// <summary>
    /// The finalizer runs Dispose, so attributes are still disposed if the owner never called it;
    /// an explicit Dispose suppresses finalization, and the disposed flag stops a second pass.
    /// </summary>
    ~RecipeSection() {Dispose();PrilavelDebug.OutLogN(60, -1);}
    public void Dispose() {
        if(!disposed) {
            int i;

            // The loop is bounded by attr_count, not attr_list.Length, so a still-null attr_list
            // with attr_count 0 is never indexed.
            for(i = 0; i < attr_count; i++) {
                attr_list[i].Dispose();
            }
            attr_count = 0;
            Array.Resize(ref attr_list, 0);
            GC.SuppressFinalize(this);
            disposed = true;
            PrilavelDebug.OutLogN(60, 0);
        }
    }
    void new_up() {PrilavelDebug.OutLogN(60, 1);}
    static public void reset_count() {PrilavelDebug.reset_trace_count(60);}
    static public int get_trace_count(ref int nc, ref int dc, ref int fc) 
        {return PrilavelDebug.get_trace_count(60, ref nc, ref dc, ref fc);}

    /// <summary>
    /// Calls free on each attribute rather than Dispose, then shrinks the array, so the same
    /// section keeps its secnm and can be filled again.
    /// </summary>
    public void clear() {
        int i;
        for(i = 0; i < attr_count; i++)
            attr_list[i].free();
        attr_count = 0;
        Array.Resize(ref attr_list, 0);
    }
    public void add_attr(string name, int fmt, int size, IntPtr value) {
        // Array.Resize creates the array when attr_list is still null, so the first call needs no
        // setup; each call copies the existing entries, so adding the fifth attribute copies four.
        Array.Resize(ref attr_list, attr_count+1);
        attr_list[attr_count++] = new DshObjPara(name, fmt, size,
            value);
    }
}

public class RecipeSectionResponse : IDisposable {
    public int rmack = 0;
    public int q_count;
    public int s_count = 0;
    public int r_count;
    public RecipeSection m_secnm;
    public string rcpbody;
    public RecipeSection[] secnm_list;
    public int err_count = 0;
    public PrilavelObjError[] err_list;
    /// <summary>
    /// Private copy of the last value accepted by set_init_info; clear resets q_count but leaves
    /// this field as it was.
    /// </summary>
    private int q_countx = 0;

    private bool disposed = false;
    public RecipeSectionResponse() {new_up();}
    /// <summary>
    /// As in RecipeSection, the finalizer falls back to Dispose, which disposes m_secnm and every
    /// listed section.
    /// </summary>
    ~RecipeSectionResponse() {Dispose();PrilavelDebug.OutLogN(59, -1);}
    public void Dispose() {
        if(!disposed) {
            // m_secnm exists only after set_m_secnm has been called, so it is null-checked.
            if(m_secnm != null) m_secnm.Dispose();
            int i;

            for(i = 0; i < s_count; i++) {
                secnm_list[i].Dispose();
            }
            GC.SuppressFinalize(this);
            disposed = true;
            PrilavelDebug.OutLogN(59, 0);
        }
    }
    void new_up() {PrilavelDebug.OutLogN(59, 1);}
    static public void reset_count() {PrilavelDebug.reset_trace_count(59);}
    static public int get_trace_count(ref int nc, ref int dc, ref int fc) 
        {return PrilavelDebug.get_trace_count(59, ref nc, ref dc, ref fc);}

    public void clear() {
        int i;
        if(m_secnm != null) m_secnm.clear();
        for(i = 0; i < s_count; i++)
            secnm_list[i].clear();
        // m_secnm is cleared but kept, so set_m_secnm must be called again before r_count lets
        // attributes be added.
        q_count = 0; r_count = 0; s_count = 0;
        Array.Resize(ref secnm_list, 0);
        err_count = 0;
        Array.Resize(ref err_list, 0);
        rcpbody = ""; rmack = 0;
    }
    /// <summary>
    /// q_count outside 1..3 returns -1 and changes nothing; the accepted value goes into q_count
    /// and q_countx.
    /// </summary>
    public int set_init_info(int q_count, string rcpbody, int rmack) {
        if(q_count < 1 || q_count > 3) return -1;
        q_countx = q_count;
        this.q_count = q_count;
        this.rcpbody = rcpbody;
        this.rmack = rmack;
        return 0;
    }
    public void set_m_secnm(string secname) {
        // Each call replaces m_secnm with a new, empty section and sets r_count to 1, the flag
        // add_m_secnm_attr checks.
        r_count = 1;
        m_secnm = new RecipeSection(secname);
    }
    public int add_m_secnm_attr(string name, int fmt, int size, IntPtr value) {
        // Rejects attributes until set_m_secnm has created m_secnm (r_count becomes 1).
        if(r_count == 0) return -1;
        m_secnm.add_attr(name, fmt,size, value);
        return 0;
    }
    public void add_secnm(string secname) {
        // The new section's index is the old s_count, which is the order value add_secnm_attr
        // expects for it.
        Array.Resize(ref secnm_list, s_count+1);
        secnm_list[s_count++] = new RecipeSection(secname);
    }
    public int add_secnm_attr(int order, string name, int fmt, int size, IntPtr value) {
        // order is a zero-based index into secnm_list; with two sections added, order 1 is
        // accepted and order 2 returns -1.
        if(order >= s_count) return -1;
        secnm_list[order].add_attr(name, fmt, size, value);
        return 0;
    }
    public void add_err(int errcode, string errtext) {
        Array.Resize(ref err_list, err_count+1);
        err_list[err_count++] = new PrilavelObjError(errcode, errtext);
    }
    public void add_err(int errcode, IntPtr errtext) {
        // PtrToStringAnsi reads a null-terminated ANSI string; IntPtr.Zero gives a null errtext.
        add_err(errcode, System.Runtime.InteropServices.Marshal.PtrToStringAnsi(errtext));
    }
}
}
