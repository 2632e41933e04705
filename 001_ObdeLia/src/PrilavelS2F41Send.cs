/*
 * Sends a remote command to the equipment given by eqid through GemSendS2F41 and turns the native
 * reply into a PrilavelRCmdRsp. The command is a managed PrilavelRCmd with parameters and nested
 * sub-parameters. setup_cmd_info converts it into a native TRCMD_INFO that is freed after sending.
 * setup_rsp_info copies the acknowledgement and per-parameter codes out of the reply and frees it.
 * send_s2f41 delivers the reply through callback_S2F41, and send_wait fills the response when the
 * call returns 0.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public class PrilavelS2F41Send : IDisposable
    {
        #region 송신정보 선언	
        // Remote Command Structure
        public PrilavelRCmd cmd_info = null;
        public int eqid = 0;
        #endregion

        #region 내부 변수
        private bool disposed = false;
        #endregion

        public PrilavelS2F41Send() { cmd_info = new PrilavelRCmd(); new_up(); }
        /// <summary>
        /// The caller's command is copied through PrilavelRCmd.copy into an instance this object
        /// owns and disposes.
        /// </summary>
        public PrilavelS2F41Send(ref PrilavelRCmd info) { cmd_info = new PrilavelRCmd(); info.copy(ref cmd_info); new_up(); }
        public PrilavelS2F41Send(int eqid) { this.eqid = eqid; cmd_info = new PrilavelRCmd(); new_up(); }
        public PrilavelS2F41Send(int eqid, ref PrilavelRCmd info) { this.eqid = eqid; cmd_info = new PrilavelRCmd(); info.copy(ref cmd_info); new_up(); }
        ~PrilavelS2F41Send() { Dispose(); PrilavelDebug.OutLogN(_file_.S2F41_Send, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                if (cmd_info != null) { cmd_info.Dispose(); cmd_info = null; }
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(_file_.S2F41_Send, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(_file_.S2F41_Send, 1); }
        static public void reset_count() { PrilavelDebug.reset_trace_count(_file_.S2F41_Send); }
        static public int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(_file_.S2F41_Send, ref nc, ref dc, ref fc); }

        public void set_info(ref PrilavelRCmd info)
        {
            // Recreates the command holder if it is null, then copies the caller's command into
            // it.
            if (cmd_info == null) cmd_info = new PrilavelRCmd();
            info.copy(ref cmd_info);
        }
        public int send(ref PrilavelRCmdRsp rsp_info, PrilavelCallback.callback_s2f41 callback, uint upara)
        {
            return send_s2f41(ref rsp_info, callback, upara);
        }
        public struct TS2F41_attr_save
        {
            public uint upara;
            public PrilavelCallback.callback_s2f41 callback;
            public PrilavelRCmdRsp rsp_info;
            public System.IntPtr erptr;
        }
        private static prilavel_api.CallbackS2F41Ptr cback_s2f41 = new prilavel_api.CallbackS2F41Ptr(callback_S2F41);
        public int send_s2f41(ref PrilavelRCmdRsp rsp_info, PrilavelCallback.callback_s2f41 callback, uint upara)
        {
            if (cmd_info == null) return -1;
            if (rsp_info == null) return -1;
            // Cleared up front so a failed send leaves no entries from an earlier call.
            rsp_info.clear();

            int errcode = 0;
            TS2F41_attr_save attr = new TS2F41_attr_save();

            attr.callback = callback;
            attr.rsp_info = rsp_info;
            attr.upara = upara;
            TRCMD_HERR_INFO erpools = new TRCMD_HERR_INFO();
            // The reply buffer starts as an empty TRCMD_HERR_INFO in unmanaged memory; native code
            // gets its address, and callback_S2F41 frees it.
            attr.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(erpools));
            Marshal.StructureToPtr(erpools, attr.erptr, false);

            // save_attr stores attr and returns the pointer passed to native code as save_ptr;
            // load_attr and free_attr in the callback read and release it.
            IntPtr sptr = DshLib.save_attr(attr);
            #region Initialize and create structures needed for function.
            TRCMD_INFO rinfo = new TRCMD_INFO();
            errcode = setup_cmd_info(ref rinfo, ref cmd_info);
            if (errcode >= 0)
            {
                erpools = new TRCMD_HERR_INFO();
                errcode = prilavel_api.GemSendS2F41(eqid, ref rinfo, attr.erptr, cback_s2f41, sptr);
                // On a negative send result the reply buffer and saved attributes are released
                // here; otherwise callback_S2F41 frees them.
                if (errcode < 0) { Marshal.FreeCoTaskMem(attr.erptr); DshLib.free_attr(sptr); }
            }
            dsh_lib.DshFreeTRCMD_INFO(ref rinfo);
            #endregion
            return errcode;
        }
        static private int callback_S2F41(
                int eqid,
                int end_status,
                ref TRCMD_HERR_INFO rsp,	// Response Structure.
                System.IntPtr save_ptr	// Call: Attributes Structure.
        )
        {
            TS2F41_attr_save attr = (TS2F41_attr_save)DshLib.load_attr(save_ptr);
            if (end_status == 0) // 정확하게 수신되었을 경우에만 처리함.
            {
                setup_rsp_info(ref attr.rsp_info, ref rsp);
            }
            // The delegate runs for every end_status; when it is not 0, rsp_info stays as cleared
            // by send_s2f41.
            attr.callback(eqid, end_status, ref attr.rsp_info, attr.upara);
            Marshal.FreeCoTaskMem(attr.erptr);
            DshLib.free_attr(save_ptr);
            return 0;
        }
        public int send_wait(ref PrilavelRCmdRsp rsp_info)
        {
            #region input data check
            if (cmd_info == null) return -1;
            if (rsp_info == null) return -1;
            #endregion
            rsp_info.clear();

            int errcode = 0;
            TRCMD_HERR_INFO erpools = new TRCMD_HERR_INFO();
            #region Initialize and create structures needed for function.
            TRCMD_INFO rinfo = new TRCMD_INFO();
            errcode = setup_cmd_info(ref rinfo, ref cmd_info);
            if (errcode >= 0)
            {
                erpools = new TRCMD_HERR_INFO();
                // The reply is written into erpools directly, so no unmanaged buffer or saved
                // attributes are needed.
                errcode = prilavel_api.GemSendS2F41(eqid, ref rinfo, ref erpools, null, IntPtr.Zero);
                dsh_lib.DshFreeTRCMD_INFO(ref rinfo);
                if (errcode == 0)
                {
                    // setup_rsp_info also frees the native parts of erpools.
                    setup_rsp_info(ref rsp_info, ref erpools);
                }
            }
            #endregion
            return errcode;
        }
        private int setup_cmd_info(ref TRCMD_INFO rinfo, ref PrilavelRCmd cmd_info)
        {
            int errcode = 0;

            #region Initialize and create structures needed for function.
            // Example: two parameters, the second of format 0 with three sub-items, give two
            // DshAddTRCMD_INFO calls and three DshAddTRCMD_PARA calls for index 1.
            dsh_lib.DshInitTRCMD_INFO(ref rinfo, cmd_info.cmd, cmd_info.count);

            for (int i = 0; i < cmd_info.count; i++)
            {
                errcode = dsh_lib.DshAddTRCMD_INFO(ref rinfo,
                    cmd_info.list[i].name,
                    cmd_info.list[i].format,
                    cmd_info.list[i].size,
                    cmd_info.list[i].value);
                if (errcode < 0) break;

                // Only format 0 parameters get their sub_list entries added, under the same index
                // i.
                if (cmd_info.list[i].format == 0)
                {
                    int sub_count = cmd_info.sub_list[i].count;
                    for (int j = 0; j < sub_count; j++)
                    {
                        errcode = dsh_lib.DshAddTRCMD_PARA(ref rinfo, i,
                            cmd_info.sub_list[i].list[j].format,
                            cmd_info.sub_list[i].list[j].size,
                            cmd_info.sub_list[i].list[j].value);
                        if (errcode < 0)
                        {
                            break;
                        }
                    }
                }

                // The inner break leaves only the sub-item loop, so this check stops the outer
                // loop too and returns the first negative code.
                if (errcode < 0) break;
            }
            #endregion

            return errcode;
        }
        static private void setup_rsp_info(ref PrilavelRCmdRsp rsp_info, ref TRCMD_HERR_INFO erlist)
        {
            rsp_info.hcack = erlist.hcack;
            if (erlist.err_count > 0)
            {
                // cpname_list holds err_count ANSI string pointers and cpack_list a parallel Int32
                // array; for err_count 2, two add_ack calls pair name 0 with code 0 and name 1
                // with code 1.
                IntPtr[] cpname_list_ptr = new IntPtr[erlist.err_count];
                Marshal.Copy(erlist.cpname_list, cpname_list_ptr, 0, erlist.err_count);
                Int32[] cpack_list_ptr = new Int32[erlist.err_count];
                Marshal.Copy(erlist.cpack_list, cpack_list_ptr, 0, erlist.err_count);

                for (int i = 0; i < erlist.err_count; i++)
                {
                    string cpname = Marshal.PtrToStringAnsi(cpname_list_ptr[i]);
                    rsp_info.add_ack(cpname, cpack_list_ptr[i]);
                }
            }
            // Frees the native reply on both the callback and send_wait paths, so erlist must not
            // be read after this.
            dsh_lib.DshFreeTRCMD_HERR_INFO(ref erlist);
        }
    }
}
