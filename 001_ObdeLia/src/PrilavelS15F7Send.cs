/*
 * Wraps the native GemSendS15F7 call for the object spec objspec on equipment eqid and fills a
 * RecipeResponse with rmack, the error list and rmspace from a TRCP_S15F8_INFO result. The
 * asynchronous send_S15F7 stores the caller's callback, upara, response and an unmanaged result
 * buffer behind a DshLib.save_attr handle. The static callback_S15F7 unpacks that state, copies
 * the result, calls the caller back and frees the buffer and handle. send_wait does the same copy
 * synchronously from a local struct. Overloads taking objspec store it in the field first.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia{
public class PrilavelS15F7Send : IDisposable {
    /// <summary>
    /// The static field keeps this callback delegate alive while the native side may still call it.
    /// </summary>
    private static prilavel_api.CallbackS15F7Ptr cback_s15f7 = new prilavel_api.CallbackS15F7Ptr(callback_S15F7);
    public int eqid = 0;
    public string objspec;
    private bool disposed = false;
    public PrilavelS15F7Send()
        {new_up();}
    public PrilavelS15F7Send(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }
    ~PrilavelS15F7Send() {Dispose();PrilavelDebug.OutLogN(87, -1);}
    public void Dispose() {
        if(!disposed) {
            GC.SuppressFinalize(this);
            disposed = true;
            PrilavelDebug.OutLogN(87, 0);
        }
    }
    void new_up() {PrilavelDebug.OutLogN(87, 1);}
    static public void reset_count() {PrilavelDebug.reset_trace_count(87);}
    static public int get_trace_count(ref int nc, ref int dc, ref int fc) 
        {return PrilavelDebug.get_trace_count(87, ref nc, ref dc, ref fc);}

    public void set_objspec(string objspec) {
        this.objspec = objspec;
    }
    public int send(string objspec, 
        ref RecipeResponse rsp_info, 
        PrilavelCallback.callback_s15f7 callback, uint upara) {
        return send_S15F7(objspec, ref rsp_info, callback, upara);
    }
    public int send_S15F7(string objspec, 
        ref RecipeResponse rsp_info, 
        PrilavelCallback.callback_s15f7 callback, uint upara) {
        this.objspec = objspec;
        return send_S15F7(ref rsp_info, callback, upara);
    }
    public int send(ref RecipeResponse rsp_info, 
        PrilavelCallback.callback_s15f7 callback, uint upara) {
        return send_S15F7(ref rsp_info, callback, upara);
    }
    public int send_S15F7(ref RecipeResponse rsp_info, 
          PrilavelCallback.callback_s15f7 callback, uint upara) {
        TS15F7_attr_save sv = new TS15F7_attr_save();
        IntPtr ptr, erptr;
        int ret;
        TRCP_S15F8_INFO einfo = new TRCP_S15F8_INFO();

        // The response is cleared before the send, and sv keeps a reference to this same object
        // for the callback to fill.
        rsp_info.clear();
        sv.callback = callback;
        sv.upara = upara;
        sv.rsp_info = rsp_info;
        // The buffer is sized for TRCP_S15F8_INFO and given a default struct's contents before the
        // native call receives its address.
        erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(einfo));
        Marshal.StructureToPtr(einfo, erptr, false);
        sv.erptr = erptr;
        ptr = DshLib.save_attr(sv);
        ret = prilavel_api.GemSendS15F7(eqid, objspec, erptr, cback_s15f7, ptr);
        // A failed send frees the buffer and saved state here; after a successful one,
        // callback_S15F7 frees them.
        if(ret < 0) {
            Marshal.FreeCoTaskMem(sv.erptr);
            DshLib.free_attr(ptr);
        }
        return ret;
    }
    
    public struct TS15F7_attr_save {
        public RecipeResponse rsp_info;
        public uint upara;
        public IntPtr erptr;
        public PrilavelCallback.callback_s15f7 callback;
    }
    static int callback_S15F7(int eqid, 
        int end_status, ref TRCP_S15F8_INFO einfo, 
        IntPtr save_ptr) {
        TS15F7_attr_save sv = (TS15F7_attr_save)DshLib.load_attr(save_ptr);

        if(end_status >= 0) {
            sv.rsp_info.rmack = einfo.rmack;
            // Here count is assigned directly rather than through set_count, so list is not
            // reallocated before copy_err_list receives it by reference.
            sv.rsp_info.count = einfo.err_count;
            PrilavelObjError.copy_err_list(einfo.err_list, ref sv.rsp_info.list,
                einfo.err_count);
            // rmspace is copied only when end_status is non-negative; a failed send leaves the
            // value it had before.
            sv.rsp_info.set_space(einfo.rmspace);
            dsh_lib.DshFreeTRCP_S15F8_INFO(ref einfo);
        }
        // The caller's callback runs for every end_status, then the unmanaged buffer and the
        // saved-state handle are freed.
        sv.callback(eqid, end_status, ref sv.rsp_info, sv.upara);
        Marshal.FreeCoTaskMem(sv.erptr);
        DshLib.free_attr(save_ptr);
        return 0;
    }
    public int send_wait(string objspec, ref RecipeResponse rsp_info) {
        this.objspec = objspec;
        return send_wait(ref rsp_info);
    }
    public int send_wait(ref RecipeResponse rspinfo) {
        TRCP_S15F8_INFO einfo = new TRCP_S15F8_INFO();
        int ret;

        rspinfo.clear();
        // With no callback and a zero handle the native call writes its result into einfo before
        // returning.
        ret = prilavel_api.GemSendS15F7(eqid, objspec, ref einfo, null, IntPtr.Zero);
        if(ret >= 0) {
            rspinfo.rmack = einfo.rmack;
            rspinfo.set_count(einfo.err_count);
            PrilavelObjError.copy_err_list(einfo.err_list, ref rspinfo.list,
                einfo.err_count);
            // send_wait stores rmspace in the same way as the asynchronous callback, before the
            // native struct is released.
            rspinfo.set_space(einfo.rmspace);
            dsh_lib.DshFreeTRCP_S15F8_INFO(ref einfo);
        }
        return ret;
    }
}
}
