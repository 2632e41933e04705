/*
 * Sends variable limit definitions, held in a managed PrilavelLimitList, to the equipment given by
 * eqid through GemSendS2F45. The native error list it returns becomes a PrilavelLimitRspList.
 * setup_limit_info builds a native TLIMIT_LIST one entry at a time. setup_rsp_info copies the
 * overall acknowledgement and each listed variable's limit IDs and codes out of the reply, then
 * frees it. send_s2f45 hands the reply to a caller's delegate through the static callback_S2F45;
 * send_wait takes the reply by reference.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public class PrilavelS2F45Send : IDisposable
    {
        #region 송신정보 선언	
        // Limit Monitoring Structure
        public PrilavelLimitList limit_list = null;
        public int eqid = 0;
        #endregion

        #region 내부 변수
        private bool disposed = false;
        #endregion

        public PrilavelS2F45Send() { limit_list = new PrilavelLimitList(); new_up(); }
        public PrilavelS2F45Send(int eqid) { this.eqid = eqid; limit_list = new PrilavelLimitList(); new_up(); }
        ~PrilavelS2F45Send() { Dispose(); PrilavelDebug.OutLogN(_file_.S2F45_Send, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                if (limit_list != null) limit_list.Dispose();
                limit_list = null;
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(_file_.S2F45_Send, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(_file_.S2F45_Send, 1); }
        static public void reset_count() { PrilavelDebug.reset_trace_count(_file_.S2F45_Send); }
        static public int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(_file_.S2F45_Send, ref nc, ref dc, ref fc); }

        /// <summary>
        /// Clears this sender's own list, then copies the first info.count entries of the caller's
        /// list into it one by one.
        /// </summary>
        public void set_list(ref PrilavelLimitList info)
        {
            limit_list.clear();
            for (int i = 0; i < info.count; i++) limit_list.add_limit(ref info.list[i]);
        }
        public int send(ref PrilavelLimitRspList rsplist, PrilavelCallback.callback_s2f45 callback, uint upara)
        {
            return send_s2f45(ref rsplist, callback, upara);
        }
        public struct TS2F45_attr_save
        {
            public uint upara;
            public PrilavelCallback.callback_s2f45 callback;
            public PrilavelLimitRspList rsp_info;
            public System.IntPtr erptr;
        }
        /// <summary>
        /// Static so the delegate native code holds is not collected while a reply is pending.
        /// </summary>
        private static prilavel_api.CallbackS2F45Ptr cback_s2f45 = new prilavel_api.CallbackS2F45Ptr(callback_S2F45);
        public int send_s2f45(ref PrilavelLimitRspList rsplist, PrilavelCallback.callback_s2f45 callback, uint upara)
        {
            rsplist.clear();

            int errcode = 0;
            TS2F45_attr_save attr = new TS2F45_attr_save();

            attr.callback = callback;
            attr.rsp_info = rsplist;
            attr.upara = upara;
            TLIMIT_ERR_LIST erpools = new TLIMIT_ERR_LIST();
            // Unmanaged reply buffer that starts as an empty TLIMIT_ERR_LIST; its address goes to
            // the native call.
            attr.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(erpools));
            Marshal.StructureToPtr(erpools, attr.erptr, false);

            IntPtr sptr = DshLib.save_attr(attr);
            #region Initialize and create structures needed for function.
            // This local shadows the field: this.limit_list is the managed source, and limit_list
            // is the native copy freed below.
            TLIMIT_LIST limit_list = new TLIMIT_LIST();
            errcode = setup_limit_info(ref limit_list, ref this.limit_list);
            if (errcode >= 0)
            {
                errcode = prilavel_api.GemSendS2F45(eqid, ref limit_list, attr.erptr, cback_s2f45, sptr);
            }
            // Covers both a failed build and a failed send: the buffer and saved attributes are
            // released here, otherwise callback_S2F45 frees them.
            if (errcode < 0) { Marshal.FreeCoTaskMem(attr.erptr); DshLib.free_attr(sptr); }
            dsh_lib.DshFreeTLIMIT_LIST(ref limit_list);
            #endregion
            return errcode;
        }
        static private int callback_S2F45(
                int eqid,
                int end_status,
                ref TLIMIT_ERR_LIST rsp,	// Response Structure.
                System.IntPtr save_ptr	// Call: Attributes Structure.
        )
        {
            TS2F45_attr_save attr = (TS2F45_attr_save)DshLib.load_attr(save_ptr);
            // vlaack is copied before the end_status check, so the delegate receives it whatever
            // end_status is.
            attr.rsp_info.vlaack = rsp.vlaack;
            if (end_status == 0) // 정확하게 수신되었을 경우에만 처리함.
            {
                setup_rsp_info(ref attr.rsp_info, ref rsp);
            }
            // The delegate runs for every end_status; the per-variable list is filled only when
            // end_status is 0.
            attr.callback(eqid, end_status, ref attr.rsp_info, attr.upara);
            Marshal.FreeCoTaskMem(attr.erptr);
            DshLib.free_attr(save_ptr);
            return 0;
        }
        public int send_wait(ref PrilavelLimitRspList rsplist)
        {
            rsplist.clear();

            int errcode = 0;
            TLIMIT_ERR_LIST erpools = new TLIMIT_ERR_LIST();
            #region Initialize and create structures needed for function.
            TLIMIT_LIST limit_list = new TLIMIT_LIST();
            errcode = setup_limit_info(ref limit_list, ref this.limit_list);
            if (errcode >= 0)
            {
                // The reply goes into erpools by reference, so nothing is saved for a callback.
                errcode = prilavel_api.GemSendS2F45(eqid, ref limit_list, ref erpools, null, IntPtr.Zero);
                dsh_lib.DshFreeTLIMIT_LIST(ref limit_list);
                if (errcode == 0)
                {
                    setup_rsp_info(ref rsplist, ref erpools);
                }
            }
            #endregion
            return errcode;
        }
        private int setup_limit_info(ref TLIMIT_LIST list, ref PrilavelLimitList limit_list)
        {
            int errcode = 0;
            dsh_lib.DshInitTLIMIT_LIST(ref list, limit_list.count);
            for (int i = 0; i < limit_list.count; i++)
            {
                TLIMIT_INFO tmplist = new TLIMIT_INFO();
                // Each entry is prepared into a temporary TLIMIT_INFO and added, and the temporary
                // is freed at once whether or not the add succeeded; the first negative code stops
                // the loop and is returned.
                limit_list.list[i].set_prepare(ref tmplist);
                errcode = dsh_lib.DshAddTLIMIT_LIST(ref list, ref tmplist);
                dsh_lib.DshFreeTLIMIT_INFO(ref tmplist);
                if (errcode < 0) break;
            }
            return errcode;
        }
        static private void setup_rsp_info(ref PrilavelLimitRspList rsplist, ref TLIMIT_ERR_LIST einfo)
        {
            rsplist.vlaack = einfo.vlaack;
            if (einfo.err_count > 0)
            {
                IntPtr[] limit_list_ptr = new IntPtr[einfo.err_count];
                Marshal.Copy(einfo.limit_list, limit_list_ptr, 0, einfo.err_count);

                for (int i = 0; i < einfo.err_count; i++)
                {
                    // Each pointer leads to one TLIMIT_ERR_INFO for a variable; limit_id and
                    // limitack are parallel Int32 arrays of lmt_count items.
                    TLIMIT_ERR_INFO ltmp = (TLIMIT_ERR_INFO)Marshal.PtrToStructure(limit_list_ptr[i], typeof(TLIMIT_ERR_INFO));

                    int lcount = ltmp.lmt_count;
                    PrilavelLimitRsp rtmp = new PrilavelLimitRsp(ltmp.vid, ltmp.lvack);
                    if (lcount > 0)
                    {
                        Int32[] lmt_id_list_ptr = new Int32[lcount];
                        Marshal.Copy(ltmp.limit_id, lmt_id_list_ptr, 0, lcount);
                        Int32[] lmt_ack_list_ptr = new Int32[lcount];
                        Marshal.Copy(ltmp.limitack, lmt_ack_list_ptr, 0, lcount);

                        // Example: lmt_count 2 gives two add_id_ack calls, pairing limit_id[0]
                        // with limitack[0] and limit_id[1] with limitack[1], then one
                        // add_limit_rsp.
                        for (int j = 0; j < lcount; j++)
                        {
                            rtmp.add_id_ack(lmt_id_list_ptr[j], lmt_ack_list_ptr[j]);
                        }
                    }
                    rsplist.add_limit_rsp(ref rtmp);
                }
            }
            // The native reply is freed here on both paths, so it must not be read afterwards.
            dsh_lib.DshFreeTLIMIT_ERR_LIST(ref einfo);
        }
    }
}
