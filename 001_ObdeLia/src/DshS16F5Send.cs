using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// Sends an S16F5 process job command with its parameters.
    /// </summary>
    public class DshS16F5Send : IDisposable
    {
        /// <summary>
        /// Static so the delegate stays alive for pending replies.
        /// </summary>
        private static prilavel_api.CallbackS16F5Ptr cback_s16f5 = new prilavel_api.CallbackS16F5Ptr(callback_S16F5);

        public struct TS16F5_attr_save
        {
            public DshS16Rsp rsp_info;
            public UInt32 upara;
            public IntPtr erptr;
            public PrilavelCallback.callback_s16f5 callback;
        }

        public int eqid = 0;
        public string prjid = "";
        public string cmd = "";
        public int count = 0;
        public DshObjPara[] list = new DshObjPara[0];

        private bool disposed = false;

        public DshS16F5Send(int eqid, string prjid, string cmd)
        {
            this.eqid = eqid;
            this.prjid = prjid;
            this.cmd = cmd;
            new_up();
        }
        ~DshS16F5Send() { Dispose(); PrilavelDebug.OutLogN(101, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                for (int i = 0; i < count; i++) list[i].Dispose();
                count = 0;
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(101, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(101, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(101); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(101, ref nc, ref dc, ref fc); }

        /// <summary>
        /// The value is sent as ASCII text.
        /// </summary>
        public void add_para(string name, string value)
        {
            Array.Resize(ref list, count + 1);
            list[count++] = new DshObjPara(name, value);
        }

        /// <summary>
        /// Returns -1 when a parameter cannot be added; info is then already freed.
        /// </summary>
        private int prepare(ref TPRJ_CMD_INFO info)
        {
            dsh_lib.DshInitTPRJ_CMD_INFO(ref info, prjid, cmd, count);
            for (int i = 0; i < count; i++)
            {
                if (dsh_lib.DshAddTPRJ_CMD_INFO(ref info, list[i].name, list[i].format, list[i].size, list[i].value) < 0)
                {
                    dsh_lib.DshFreeTPRJ_CMD_INFO(ref info);
                    return -1;
                }
            }
            return 0;
        }

        private static void setup_rsp(ref TPRJ_CMD_ERR_INFO einfo, DshS16Rsp rsp_info)
        {
            rsp_info.set_init_info(Marshal.PtrToStringAnsi(einfo.prjobid), einfo.acka);
            rsp_info.set_count(einfo.err_count);
            PrilavelObjError.copy_err_list(einfo.err_list, ref rsp_info.list, einfo.err_count);
            dsh_lib.DshFreeTPRJ_CMD_ERR_INFO(ref einfo);
        }

        public int send(ref DshS16Rsp rsp_info, PrilavelCallback.callback_s16f5 callback, UInt32 upara)
        {
            return send_S16F5(ref rsp_info, callback, upara);
        }

        public int send_S16F5(ref DshS16Rsp rsp_info, PrilavelCallback.callback_s16f5 callback, UInt32 upara)
        {
            if (rsp_info == null) return -1;
            rsp_info.clear();
            TPRJ_CMD_INFO info = new TPRJ_CMD_INFO();
            if (prepare(ref info) < 0) return -1;

            TS16F5_attr_save attr_save = new TS16F5_attr_save();
            attr_save.rsp_info = rsp_info;
            attr_save.callback = callback;
            attr_save.upara = upara;
            attr_save.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(typeof(TPRJ_CMD_ERR_INFO)));
            Marshal.StructureToPtr(new TPRJ_CMD_ERR_INFO(), attr_save.erptr, false);
            IntPtr attr_ptr = DshLib.save_attr(attr_save);

            int ret = prilavel_api.GemSendS16F5(eqid, ref info, attr_save.erptr, cback_s16f5, attr_ptr);
            dsh_lib.DshFreeTPRJ_CMD_INFO(ref info);
            // On success callback_S16F5 frees both blocks.
            if (ret < 0)
            {
                Marshal.FreeCoTaskMem(attr_save.erptr);
                DshLib.free_attr(attr_ptr);
            }
            return ret;
        }

        private static int callback_S16F5(int eqid, int end_status, ref TPRJ_CMD_ERR_INFO einfo, IntPtr save_ptr)
        {
            TS16F5_attr_save attr_save = (TS16F5_attr_save)DshLib.load_attr(save_ptr);
            if (end_status >= 0) setup_rsp(ref einfo, attr_save.rsp_info);
            attr_save.callback(eqid, end_status, ref attr_save.rsp_info, attr_save.upara);
            Marshal.FreeCoTaskMem(attr_save.erptr);
            DshLib.free_attr(save_ptr);
            return 0;
        }

        public int send_wait(ref DshS16Rsp rsp_info)
        {
            if (rsp_info == null) return -1;
            rsp_info.clear();
            TPRJ_CMD_INFO info = new TPRJ_CMD_INFO();
            if (prepare(ref info) < 0) return -1;
            TPRJ_CMD_ERR_INFO einfo = new TPRJ_CMD_ERR_INFO();
            int ret = prilavel_api.GemSendS16F5(eqid, ref info, ref einfo, (prilavel_api.CallbackS16F5Ptr)null, IntPtr.Zero);
            dsh_lib.DshFreeTPRJ_CMD_INFO(ref info);
            if (ret >= 0) setup_rsp(ref einfo, rsp_info);
            return ret;
        }
    }
}
