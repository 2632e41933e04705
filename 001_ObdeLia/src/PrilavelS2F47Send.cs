/*
 * Requests the limit attributes of the variables in vid_list from the equipment given by eqid
 * through GemSendS2F47. The reply is rebuilt as DshLimit objects in a DshS2F48LimitRspList.
 * Variable IDs are gathered with add_vid. send_s2f47 hands the reply to a caller's delegate
 * through the static callback_S2F47, while send_wait takes the reply structure by reference. Both
 * paths pass the native reply to setup_rsp_info, which makes one DshLimit per variable, fills it
 * and frees the native reply.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public class PrilavelS2F47Send : IDisposable
    {
        #region 송신정보 선언	
        public int count = 0;
        /// <summary>
        /// Grown one element per add_vid so its length equals count; it is null until the first
        /// add_vid or clear.
        /// </summary>
        public uint[] vid_list;
        public int eqid = 0;
        #endregion

        #region 내부 변수
        private bool disposed = false;
        #endregion

        public PrilavelS2F47Send() { new_up(); }
        public PrilavelS2F47Send(int eqid) { this.eqid = eqid; new_up(); }
        ~PrilavelS2F47Send() { Dispose(); PrilavelDebug.OutLogN(_file_.S2F47_Send, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(_file_.S2F47_Send, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(_file_.S2F47_Send, 1); }
        static public void reset_count() { PrilavelDebug.reset_trace_count(_file_.S2F47_Send); }
        static public int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(_file_.S2F47_Send, ref nc, ref dc, ref fc); }

        public void clear()
        {
            count = 0;
            Array.Resize(ref vid_list, 0);
        }
        public void add_vid(uint vid)
        {
            Array.Resize(ref vid_list, count + 1);
            vid_list[count++] = vid;
        }
        private void set_vid_list(int count, UInt32[] vid_list)
        {
            this.count = count;
            // Builds a new array of the given count, so the argument must hold at least count
            // items; later changes to the argument do not reach this list.
            this.vid_list = new UInt32[count];
            for (int i = 0; i < count; i++) this.vid_list[i] = vid_list[i];
        }
        public int send(ref DshS2F48LimitRspList rsp_info, PrilavelCallback.callback_s2f47 callback, uint upara)
        {
            return send_s2f47(ref rsp_info, callback, upara);
        }
        public struct TS2F47_attr_save
        {
            public DshS2F48LimitRspList limit_rsp_list;
            public uint upara;
            public PrilavelCallback.callback_s2f47 callback;
            public System.IntPtr erptr;
        }
        /// <summary>
        /// Static so the delegate native code holds is not collected while a reply is pending.
        /// </summary>
        private static prilavel_api.CallbackS2F47Ptr cback_s2f47 = new prilavel_api.CallbackS2F47Ptr(callback_S2F47);
        public int send_s2f47(ref DshS2F48LimitRspList rsp_info, PrilavelCallback.callback_s2f47 callback, uint upara)
        {
            TS2F47_attr_save attr = new TS2F47_attr_save();

            attr.callback = callback;
            attr.upara = upara;
            // Unlike send_wait, this path does not clear rsp_info before sending.
            attr.limit_rsp_list = rsp_info;
            TLIMIT_RSP_LIST erpools = new TLIMIT_RSP_LIST();
            attr.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(erpools));
            Marshal.StructureToPtr(erpools, attr.erptr, false);

            IntPtr sptr = DshLib.save_attr(attr);

            int errcode = prilavel_api.GemSendS2F47(eqid, vid_list, count, attr.erptr, cback_s2f47, sptr);
            // On a negative result the buffer and saved attributes are released here; otherwise
            // callback_S2F47 frees them after calling the delegate.
            if (errcode < 0) { Marshal.FreeCoTaskMem(attr.erptr); DshLib.free_attr(sptr); }
            return errcode;
        }
        static private int callback_S2F47(
                int eqid, 	// Equipment Id.
                int end_status,	// 0 or Transaction Timeout;
                ref TLIMIT_RSP_LIST rsp_info,	// List of TLIMIT_RSP_LIST;
                System.IntPtr save_ptr		// Call: Attributes Structure.
        )
        {
            // Reads back the reply list, delegate, upara and buffer pointer that send_s2f47 saved.
            TS2F47_attr_save attr = (TS2F47_attr_save)DshLib.load_attr(save_ptr);
            if (end_status == 0) // 정확하게 수신되었을 경우에만 처리함.
            {
                setup_rsp_info(eqid, ref attr.limit_rsp_list, ref rsp_info);
            }
            attr.callback(eqid, end_status, ref attr.limit_rsp_list, attr.upara);

            Marshal.FreeCoTaskMem(attr.erptr);
            DshLib.free_attr(save_ptr);
            return 0;
        }
        public int send_wait(ref DshS2F48LimitRspList limit_rsp_list)
        {
            limit_rsp_list.clear();
            TLIMIT_RSP_LIST erpools = new TLIMIT_RSP_LIST();
            // Called without a delegate; the reply is written straight into erpools.
            int errcode = prilavel_api.GemSendS2F47(eqid, vid_list, count, ref erpools, null, IntPtr.Zero);
            if (errcode == 0)
            {
                setup_rsp_info(eqid, ref limit_rsp_list, ref erpools);
            }
            return errcode;
        }
        static private void setup_rsp_info(int eqid, ref DshS2F48LimitRspList limit_rsp_list, ref TLIMIT_RSP_LIST einfo)
        {
            // count is set from vid_count even when it is 0, while list is replaced only when
            // there is at least one variable.
            limit_rsp_list.count = einfo.vid_count;
            if (einfo.vid_count > 0)
            {
                limit_rsp_list.list = new DshLimit[einfo.vid_count];
                IntPtr[] limit_list_ptr = new IntPtr[einfo.vid_count];
                Marshal.Copy(einfo.limit_list, limit_list_ptr, 0, einfo.vid_count);

                for (int i = 0; i < einfo.vid_count; i++)
                {
                    // Each pointer leads to one TLIMIT_RSP_INFO, whose limitid_list in turn holds
                    // limit_count pointers to TLIMIT_ID_INFO entries.
                    TLIMIT_RSP_INFO ltmp = (TLIMIT_RSP_INFO)Marshal.PtrToStructure(limit_list_ptr[i], typeof(TLIMIT_RSP_INFO));
                    limit_rsp_list.list[i] = new DshLimit(eqid, ltmp.vid);
                    // The constructor loads the equipment's own limits; the reply holds only its own.
                    limit_rsp_list.list[i].clear();
                    limit_rsp_list.list[i].set_min_max(ltmp.limit_min, ltmp.limit_max);
                    limit_rsp_list.list[i].units = Marshal.PtrToStringAnsi(ltmp.units);
                    limit_rsp_list.list[i].format = ltmp.format;
                    limit_rsp_list.list[i].size = ltmp.asize;

                    if (ltmp.limit_count > 0)
                    {
                        IntPtr[] lmt_id_list_ptr = new IntPtr[ltmp.limit_count];
                        Marshal.Copy(ltmp.limitid_list, lmt_id_list_ptr, 0, ltmp.limit_count);
                        for (int j = 0; j < ltmp.limit_count; j++)
                        {
                            TLIMIT_ID_INFO lmtids = (TLIMIT_ID_INFO)Marshal.PtrToStructure(lmt_id_list_ptr[j], typeof(TLIMIT_ID_INFO));
                            // Example: a variable with limit_count 2 gets two add_limitid calls,
                            // each passing its limit ID cast to int with its upperdb and lowerdb
                            // values.
                            limit_rsp_list.list[i].add_limitid((int)lmtids.limit_id, lmtids.upperdb, lmtids.lowerdb);
                        }
                    }
                }
            }
            // Frees the native reply on both paths once its values, including the units strings,
            // have been copied into managed objects.
            dsh_lib.DshFreeTLIMIT_RSP_LIST(ref einfo);
        }
    }
}
