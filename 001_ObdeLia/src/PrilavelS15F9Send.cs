/*
 * Wraps the native GemSendS15F9 call for recipe rcpid on equipment eqid and fills a RecipeResponse
 * with rmack, the error list, rcpstat and the rcpver string from a TRCP_S15F10_INFO result.
 * send_S15F9 sends asynchronously. It saves the caller's callback, upara, response and an
 * unmanaged result buffer behind a DshLib.save_attr handle, which the static callback_S15F9 later
 * loads, fills from, passes to the caller and frees. send_wait copies the same fields
 * synchronously from a local struct. Overloads that take rcpid store it in the field before
 * sending, so set_rcpid or an earlier send supplies it for the others.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia{
public class PrilavelS15F9Send : IDisposable {
    /// <summary>
    /// Stored statically so the delegate handed to native code stays reachable until the callback
    /// has run.
    /// </summary>
    private static prilavel_api.CallbackS15F9Ptr cback_s15f9 = new prilavel_api.CallbackS15F9Ptr(callback_S15F9);
    public int eqid = 0;
    public string rcpid;
    private bool disposed = false;

    public PrilavelS15F9Send()
        {new_up();}
    public PrilavelS15F9Send(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }
    ~PrilavelS15F9Send() {Dispose();PrilavelDebug.OutLogN(88, -1);}
    public void Dispose() {
        if(!disposed) {
            GC.SuppressFinalize(this);
            disposed = true;
            PrilavelDebug.OutLogN(88, 0);
        }
    }
    void new_up() {PrilavelDebug.OutLogN(88, 1);}
    static public void reset_count() {PrilavelDebug.reset_trace_count(88);}
    static public int get_trace_count(ref int nc, ref int dc, ref int fc) 
        {return PrilavelDebug.get_trace_count(88, ref nc, ref dc, ref fc);}

    public void set_rcpid(string rcpid) {
        this.rcpid = rcpid;
    }
    public int send(string rcpid, ref RecipeResponse rsp_info, 
        PrilavelCallback.callback_s15f9 callback, uint upara) {
        return send_S15F9(rcpid, ref rsp_info, callback, upara);
    }
    public int send_S15F9(string rcpid, ref RecipeResponse rsp_info, 
        PrilavelCallback.callback_s15f9 callback, uint upara) {
        this.rcpid = rcpid;
        return send_S15F9(ref rsp_info, callback, upara);
    }
    public int send(ref RecipeResponse rsp_info, 
        PrilavelCallback.callback_s15f9 callback, uint upara) {
        return send_S15F9(ref rsp_info, callback, upara);
    }
    public int send_S15F9(ref RecipeResponse rsp_info, 
          PrilavelCallback.callback_s15f9 callback, uint upara) {
        TS15F9_attr_save sv = new TS15F9_attr_save();
        IntPtr ptr, erptr;
        int ret;
        TRCP_S15F10_INFO einfo = new TRCP_S15F10_INFO();

        // Clearing drops errors from an earlier use of this response; rcpstate and rcpver keep
        // their old values until a successful result overwrites them.
        rsp_info.clear();
        sv.callback = callback;
        sv.upara = upara;
        sv.rsp_info = rsp_info;
        // The unmanaged result buffer is sized for TRCP_S15F10_INFO and filled from a default
        // struct before the send.
        erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(einfo));
        Marshal.StructureToPtr(einfo, erptr, false);
        sv.erptr = erptr;
        ptr = DshLib.save_attr(sv);
        ret = prilavel_api.GemSendS15F9(eqid, rcpid, erptr, cback_s15f9, ptr);
        // Only a negative return frees the buffer and saved state here; on success callback_S15F9
        // frees them.
        if(ret < 0) {
            Marshal.FreeCoTaskMem(sv.erptr);
            DshLib.free_attr(ptr);
        }
        return ret;
    }
    
    public struct TS15F9_attr_save {
        public RecipeResponse rsp_info;
        public uint upara;
        public IntPtr erptr;
        public PrilavelCallback.callback_s15f9 callback;
    }
    static int callback_S15F9(int eqid, 
        int end_status, ref TRCP_S15F10_INFO einfo, 
        IntPtr save_ptr) {
        TS15F9_attr_save sv = (TS15F9_attr_save)DshLib.load_attr(save_ptr);

        // On a negative end_status nothing is copied and the native struct is not freed here, but
        // the caller's callback still runs.
        if(end_status >= 0) {
            sv.rsp_info.rmack = einfo.rmack;
            sv.rsp_info.set_count(einfo.err_count);
            PrilavelObjError.copy_err_list(einfo.err_list, ref sv.rsp_info.list, einfo.err_count);
            // rcpver is turned into a managed string before PrilavelFreeTRCP_S15F10_INFO releases
            // the native buffer it points into.
            sv.rsp_info.set_state_version(einfo.rcpstat,
                Marshal.PtrToStringAnsi(einfo.rcpver));
            dsh_lib.DshFreeTRCP_S15F10_INFO(ref einfo);
        }
        // Cleanup follows the caller's callback, so the response and buffer are still valid while
        // the callback runs.
        sv.callback(eqid, end_status, ref sv.rsp_info, sv.upara);
        Marshal.FreeCoTaskMem(sv.erptr);
        DshLib.free_attr(save_ptr);
        return 0;
    }
    public int send_wait(string rcpid, ref RecipeResponse rsp_info) {
        this.rcpid = rcpid;
        return send_wait(ref rsp_info);
    }
    public int send_wait(ref RecipeResponse rspinfo) {
        TRCP_S15F10_INFO einfo = new TRCP_S15F10_INFO();
        int ret;

        rspinfo.clear();
        // A null callback and a zero handle make this call fill einfo directly before it returns.
        ret = prilavel_api.GemSendS15F9(eqid, rcpid, ref einfo, null, IntPtr.Zero);
        if(ret >= 0) {
            rspinfo.rmack = einfo.rmack;
            rspinfo.set_count(einfo.err_count);
            PrilavelObjError.copy_err_list(einfo.err_list, ref rspinfo.list, einfo.err_count);
            rspinfo.set_state_version(einfo.rcpstat,
                Marshal.PtrToStringAnsi(einfo.rcpver));
            dsh_lib.DshFreeTRCP_S15F10_INFO(ref einfo);
        }
        return ret;
    }
}
}
