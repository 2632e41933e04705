/*
 * Wraps the native GemSendS16F11 call, which sends project data for equipment eqid and fills a
 * DshS16Rsp with the project id, acka and the returned error list. The data to send is built in
 * the reused TPRJ_INFO field pinfo. It comes either from GemGetPrjInfo for a project id, or from
 * DshPrj.prepare_set on a caller's DshPrj or on the copy held in prj_class. Each public overload
 * then reaches one of two private senders. One registers the static callback_S16F11 with saved
 * state from DshLib.save_attr; the other waits and reads the result directly. Both release pinfo
 * through DshFreeTPRJ_INFO right after the native call, whatever it returned.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia{
public class PrilavelS16F11Send : IDisposable {
    private static prilavel_api.CallbackS16F11Ptr cback_s16f11 = new prilavel_api.CallbackS16F11Ptr(callback_S16F11);
    public int eqid = 0;
    /// <summary>
    /// A copy owned by this object: the constructors and set_info copy the caller's DshPrj into it,
    /// and Dispose releases it.
    /// </summary>
    public DshPrj prj_class;
    /// <summary>
    /// Scratch TPRJ_INFO that is refilled before every send and released after it, so no data
    /// carries from one send to the next.
    /// </summary>
    private TPRJ_INFO pinfo = new TPRJ_INFO();

    private bool disposed = false;
    public PrilavelS16F11Send() {new_up();}
    public PrilavelS16F11Send(ref DshPrj prj_class) {
        this.prj_class = new DshPrj();
        prj_class.copy(ref this.prj_class);
        new_up();
    }
    public PrilavelS16F11Send(int eqid) {
        this.eqid = eqid;
        new_up();
    }
    public PrilavelS16F11Send(int eqid, ref DshPrj prj_class) {
        this.eqid = eqid;
        this.prj_class = new DshPrj();
        prj_class.copy(ref this.prj_class);
        new_up();
    }
    ~PrilavelS16F11Send() {Dispose();PrilavelDebug.OutLogN(90, -1);}
    public void Dispose() {
        if(!disposed) {
            // prj_class is set to null after disposal, so a later send creates a fresh DshPrj
            // instead of using the disposed one.
            if (prj_class != null) {
                prj_class.Dispose();
                prj_class = null;
            }
            GC.SuppressFinalize(this);
            disposed = true;
            PrilavelDebug.OutLogN(90, 0);
        }
    }
    void new_up() {PrilavelDebug.OutLogN(90, 1);}
    static public void reset_count() {PrilavelDebug.reset_trace_count(90);}
    static public int get_trace_count(ref int nc, ref int dc, ref int fc) 
        {return PrilavelDebug.get_trace_count(90, ref nc, ref dc, ref fc);}

    public void set_info(ref DshPrj prj_class) {
        // A null argument is replaced by a new DshPrj, and that empty object is copied into
        // prj_class.
        if(prj_class == null) prj_class = new DshPrj();
        prj_class.copy(ref this.prj_class);
    }
    public int send(string prjid, 
        ref DshS16Rsp rsp_info, 
        PrilavelCallback.callback_s16f11 callback, uint upara) {
        return send_s16f11(prjid, ref rsp_info, callback, upara);
    }
    public int send_s16f11(string prjid, 
        ref DshS16Rsp rsp_info, 
        PrilavelCallback.callback_s16f11 callback, uint upara) {
        int ret;
        // This path fills pinfo from the native side by project id; prj_class is not read for the
        // data sent.
        ret = prilavel_api.GemGetPrjInfo(eqid, prjid, ref pinfo);
        if(ret < 0) return -1;
        // prj_class is created if absent only so the private sender's null check passes.
        if(prj_class == null) prj_class = new DshPrj();
        return send_s16f11(ref pinfo, rsp_info, 
            callback, upara);
    }
    public int send(ref DshPrj prj_class, 
        ref DshS16Rsp rsp_info, 
        PrilavelCallback.callback_s16f11 callback, uint upara) {
        return send_s16f11(ref prj_class, ref rsp_info, 
            callback, upara);
    }
    public int send_s16f11(ref DshPrj prj_class, 
        ref DshS16Rsp rsp_info, 
        PrilavelCallback.callback_s16f11 callback, uint upara) {
        int ret;
        if(this.prj_class == null) this.prj_class = new DshPrj();
        // The caller's DshPrj is first copied into prj_class, but pinfo is prepared from the
        // caller's object itself.
        prj_class.copy(ref this.prj_class);
        ret = prj_class.prepare_set(ref pinfo);
        if(ret < 0) return -1;
        return send_s16f11(ref pinfo, rsp_info, 
            callback, upara);
    }
    public int send(ref DshS16Rsp rsp_info, 
        PrilavelCallback.callback_s16f11 callback, uint upara) {
        return send_s16f11(ref rsp_info, 
            callback, upara);
    }
    public int send_s16f11(ref DshS16Rsp rsp_info, 
          PrilavelCallback.callback_s16f11 callback, uint upara) {
        int ret;
        if(prj_class == null) prj_class = new DshPrj();
        // This path sends the stored prj_class; a negative result from prepare_set returns -1
        // before anything is allocated.
        ret = prj_class.prepare_set(ref pinfo);
        if(ret < 0) return -1;
        return send_s16f11(ref pinfo, rsp_info, 
            callback, upara);
    }
    /// <summary>
    /// Shared asynchronous sender. rsp_info is taken by value because only the object it points to,
    /// not the caller's variable, is filled later.
    /// </summary>
    int send_s16f11(ref TPRJ_INFO pinfo, 
        DshS16Rsp rsp_info, 
        PrilavelCallback.callback_s16f11 callback, uint upara) {
        TS16F11_attr_save sv = new TS16F11_attr_save();
        IntPtr ptr, erptr;
        int ret;
        TPRJ_ERR_INFO einfo = new TPRJ_ERR_INFO();

        // Both null checks return -1 before any unmanaged memory is allocated or any state is
        // saved.
        if(prj_class == null) return -1;
        if(rsp_info == null) return -1;
        rsp_info.clear();
        sv.callback = callback;
        sv.upara = upara;
        sv.rsp_info = rsp_info;
        erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(einfo));
        Marshal.StructureToPtr(einfo, erptr, false);
        sv.erptr = erptr;
        ptr = DshLib.save_attr(sv);
        ret = prilavel_api.GemSendS16F11(eqid, ref pinfo, erptr, cback_s16f11, ptr);
        // pinfo is released straight after the send, on success or failure, because the native
        // call has already used it.
        dsh_lib.DshFreeTPRJ_INFO(ref pinfo);
        // On failure the buffer and saved state are freed here; on success callback_S16F11 frees
        // them after the caller's callback.
        if(ret < 0) {
            Marshal.FreeCoTaskMem(sv.erptr);
            DshLib.free_attr(ptr);
        }
        return ret;
    }
    
    public struct TS16F11_attr_save {
        public DshS16Rsp rsp_info;
        public uint upara;
        public IntPtr erptr;
        public PrilavelCallback.callback_s16f11 callback;
    }
    static int callback_S16F11(int eqid, 
        int end_status, ref TPRJ_ERR_INFO einfo, 
        IntPtr save_ptr) {
        TS16F11_attr_save sv = (TS16F11_attr_save)DshLib.load_attr(save_ptr);
        if(end_status >= 0) {
            IntPtr[] list;
            // The native project list is copied into a managed IntPtr array, and only its first
            // entry is read as the project id string.
            list = new IntPtr[einfo.prj_count];
            Marshal.Copy(einfo.prj_list, list, 0, einfo.prj_count);
            // err_count is read into a local before the response is updated and the native struct
            // is freed.
            int err_count = einfo.err_count;
            sv.rsp_info.set_init_info(Marshal.PtrToStringAnsi(list[0]), einfo.acka);
            sv.rsp_info.set_count(einfo.err_count);
            PrilavelObjError.copy_err_list(einfo.err_list, ref sv.rsp_info.list,
                err_count);
            dsh_lib.DshFreeTPRJ_ERR_INFO(ref einfo);
        }
        // The caller's callback runs for every end_status, before the unmanaged buffer and saved
        // state are released.
        sv.callback(eqid, end_status, ref sv.rsp_info, sv.upara);
        Marshal.FreeCoTaskMem(sv.erptr);
        DshLib.free_attr(save_ptr);
        return 0;
    }
    public int send_wait(ref DshS16Rsp rsp_info) {
        int ret;
        // The synchronous overloads pick the pinfo source the same way as the send_s16f11
        // overloads with matching parameters.
        if(prj_class == null) prj_class = new DshPrj();
        ret = prj_class.prepare_set(ref pinfo);
        if(ret < 0) return -1;
        return send_wait(ref pinfo, rsp_info);
    }
    public int send_wait(string prjid, ref DshS16Rsp rsp_info) {
        int ret;
        ret = prilavel_api.GemGetPrjInfo(eqid, prjid, ref pinfo);
        if(ret < 0) return -1;
        if(prj_class == null) prj_class = new DshPrj();
        return send_wait(ref pinfo, rsp_info);
    }
    public int send_wait(ref DshPrj prj_class, ref DshS16Rsp rsp_info) {
        int ret;
        if(this.prj_class == null) this.prj_class = new DshPrj();
        prj_class.copy(ref this.prj_class);
        ret = prj_class.prepare_set(ref pinfo);
        if(ret < 0) return -1;
        return send_wait(ref pinfo, rsp_info);
    }
    int send_wait(ref TPRJ_INFO pinfo, DshS16Rsp rsp_info) {
        int ret;
        TPRJ_ERR_INFO einfo = new TPRJ_ERR_INFO();

        if(prj_class == null) return -1;
        if(rsp_info == null) return -1;
        rsp_info.clear();
        // Without a callback or handle the native call fills einfo before returning, and pinfo is
        // released right after it.
        ret = prilavel_api.GemSendS16F11(eqid, ref pinfo, ref einfo, null, IntPtr.Zero);
        dsh_lib.DshFreeTPRJ_INFO(ref pinfo);
        if(ret >= 0) {
            IntPtr[] list;
            list = new IntPtr[einfo.prj_count];
            Marshal.Copy(einfo.prj_list, list, 0, einfo.prj_count);
            int err_count = einfo.err_count;
            rsp_info.set_init_info(Marshal.PtrToStringAnsi(list[0]), einfo.acka);
            rsp_info.set_count(einfo.err_count);
            PrilavelObjError.copy_err_list(einfo.err_list, ref rsp_info.list,
                err_count);
            dsh_lib.DshFreeTPRJ_ERR_INFO(ref einfo);
        }
        return ret;
    }
}
}
