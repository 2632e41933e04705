/*
 * Wraps the native GemSendS15F5 call, which sends rcpid and new_rcpid for equipment eqid, and
 * fills a RecipeResponse with the returned rmack and error list. send_S15F5 is the asynchronous
 * path. It places the caller's callback, upara, response object and an unmanaged result buffer
 * behind a handle from DshLib.save_attr; the static callback_S15F5 later unpacks them, fills the
 * response, calls the caller back and frees both. send_wait passes no callback and reads the
 * result straight into a local TRCP_ERR_INFO. Overloads that take ids store them in the fields
 * first, so later calls without ids reuse them.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia{
public class PrilavelS15F5Send : IDisposable {
    /// <summary>
    /// Holding the delegate in a static field keeps it reachable for as long as the native side may
    /// call it.
    /// </summary>
    private static prilavel_api.CallbackS15F5Ptr cback_s15f5 = new prilavel_api.CallbackS15F5Ptr(callback_S15F5);
    public int eqid = 0;
    public string rcpid;
    public string new_rcpid;
    private bool disposed = false;

    public PrilavelS15F5Send()
        {new_up();}
    public PrilavelS15F5Send(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }
    ~PrilavelS15F5Send() {Dispose();PrilavelDebug.OutLogN(85, -1);}
    public void Dispose() {
        if(!disposed) {
            GC.SuppressFinalize(this);
            disposed = true;
            PrilavelDebug.OutLogN(85, 0);
        }
    }
    void new_up() {PrilavelDebug.OutLogN(85, 1);}
    static public void reset_count() {PrilavelDebug.reset_trace_count(85);}
    static public int get_trace_count(ref int nc, ref int dc, ref int fc) 
        {return PrilavelDebug.get_trace_count(85, ref nc, ref dc, ref fc);}

    public void set_info(string rcpid, string new_rcp) {
        this.rcpid = rcpid;
        this.new_rcpid = new_rcp;
    }
    public int send(string rcpid, string new_rcp, ref RecipeResponse rsp_info, 
        PrilavelCallback.callback_s15f5 callback, uint upara) {
        return send_S15F5(rcpid, new_rcp, ref rsp_info, 
            callback, upara);
    }
    public int send_S15F5(string rcpid, string new_rcp, ref RecipeResponse rsp_info, 
        PrilavelCallback.callback_s15f5 callback, uint upara) {
        this.rcpid = rcpid;
        this.new_rcpid = new_rcp;
        return send_S15F5(ref rsp_info, callback, upara);
    }
    public int send(ref RecipeResponse rsp_info, 
        PrilavelCallback.callback_s15f5 callback, uint upara) {
        return send_S15F5(ref rsp_info, callback, upara);
    }
    public int send_S15F5(ref RecipeResponse rsp_info, 
        PrilavelCallback.callback_s15f5 callback, uint upara) {
        TS15F5_attr_save sv = new TS15F5_attr_save();
        IntPtr ptr, erptr;
        int ret;
        TRCP_ERR_INFO einfo = new TRCP_ERR_INFO();

        // Clearing first leaves only this call's errors. sv holds the same RecipeResponse object,
        // so the callback's writes reach the caller's instance.
        rsp_info.clear();
        sv.callback = callback;
        sv.upara = upara;
        sv.rsp_info = rsp_info;
        // The unmanaged buffer is sized for TRCP_ERR_INFO and initialised from a default struct
        // before its address is handed to the native call.
        erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(einfo));
        Marshal.StructureToPtr(einfo, erptr, false);
        sv.erptr = erptr;
        ptr = DshLib.save_attr(sv);
        ret = prilavel_api.GemSendS15F5(eqid, rcpid, new_rcpid, erptr, cback_s15f5, ptr);
        // On a negative return the buffer and saved state are freed here; otherwise callback_S15F5
        // frees them after calling the caller back.
        if(ret < 0) {
            Marshal.FreeCoTaskMem(sv.erptr);
            DshLib.free_attr(ptr);
        }
        return ret;
    }
    
    /// <summary>
    /// State carried from send_S15F5 to callback_S15F5 through the save_attr handle.
    /// </summary>
    public struct TS15F5_attr_save {
        public RecipeResponse rsp_info;
        public uint upara;
        public IntPtr erptr;
        public PrilavelCallback.callback_s15f5 callback;
    }
    static int callback_S15F5(int eqid, 
        int end_status, ref TRCP_ERR_INFO einfo, 
        IntPtr save_ptr) {
        TS15F5_attr_save sv = (TS15F5_attr_save)DshLib.load_attr(save_ptr);
        // Results are copied only for a non-negative end_status; the caller's callback runs either
        // way, getting the cleared response on failure.
        if(end_status >= 0) {
            sv.rsp_info.rmack = einfo.rmack;
            sv.rsp_info.set_count(einfo.err_count);
            PrilavelObjError.copy_err_list(einfo.err_list, ref sv.rsp_info.list, einfo.err_count);
            // The native result is released only after its error list has been copied into managed
            // PrilavelObjError objects.
            dsh_lib.DshFreeTRCP_ERR_INFO(ref einfo);
        }
        sv.callback(eqid, end_status, ref sv.rsp_info, sv.upara);
        Marshal.FreeCoTaskMem(sv.erptr);
        DshLib.free_attr(save_ptr);
        return 0;
    }
    public int send_wait(string rcpid, string new_rcp, ref RecipeResponse rsp_info) {
        this.rcpid = rcpid;
        this.new_rcpid = new_rcp;
        return send_wait(ref rsp_info);
    }
    public int send_wait(ref RecipeResponse rspinfo) {
        TRCP_ERR_INFO einfo = new TRCP_ERR_INFO();
        int ret;

        rspinfo.clear();
        // A null callback and a zero handle make the native call fill einfo directly before it
        // returns.
        ret = prilavel_api.GemSendS15F5(eqid, rcpid, new_rcpid, ref einfo, null, IntPtr.Zero);
        if(ret >= 0) {
            rspinfo.rmack = einfo.rmack;
            rspinfo.set_count(einfo.err_count);
            PrilavelObjError.copy_err_list(einfo.err_list, ref rspinfo.list, einfo.err_count);
            dsh_lib.DshFreeTRCP_ERR_INFO(ref einfo);
        }
        return ret;
    }
}
}
