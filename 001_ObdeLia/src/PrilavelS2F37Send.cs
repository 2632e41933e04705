/*
 * Keeps a list of event IDs and sends it with a ceed value to the equipment given by eqid through
 * the native GemSendS2F37 call. send and send_s2f37 hand the reply to a caller's delegate through
 * the static callback_S2F37, carrying the delegate and upara in an unmanaged block that the
 * callback frees. send_wait passes no callback.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public class PrilavelS2F37Send : IDisposable
    {
        #region 송신정보 선언	
        public int count = 0;	// Number of CEIDs.
        /// <summary>
        /// Grown one element per add_ceid, so its length matches count; it stays null until the
        /// first add_ceid or clear.
        /// </summary>
        public uint[] id_list;
        public int eqid = 0;
        #endregion

        #region 내부 변수
        private bool disposed = false;
        #endregion

        public PrilavelS2F37Send() { new_up(); }
        public PrilavelS2F37Send(int eqid) { this.eqid = eqid; new_up(); }
        ~PrilavelS2F37Send() { Dispose(); PrilavelDebug.OutLogN(_file_.S2F37_Send, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(_file_.S2F37_Send, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(_file_.S2F37_Send, 1); }
        static public void reset_count() { PrilavelDebug.reset_trace_count(_file_.S2F37_Send); }
        static public int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(_file_.S2F37_Send, ref nc, ref dc, ref fc); }

        public void clear()
        {
            count = 0;
            Array.Resize(ref id_list, 0);
        }
        public void add_ceid(uint ceid)
        {
            Array.Resize(ref id_list, count + 1);
            id_list[count++] = ceid;
        }

        public int send(int ceed, ref int erack, PrilavelCallback.callback_s2f37 callback, uint upara)
        {
            return send_s2f37(ceed, ref erack, callback, upara);
        }
        public struct TS2F37_attr_save
        {
            public uint upara;
            public PrilavelCallback.callback_s2f37 callback;
        }
        /// <summary>
        /// Static so the delegate given to native code stays reachable and is not collected while
        /// replies are pending.
        /// </summary>
        private static prilavel_api.CallbackS2F37Ptr cback_s2f37 = new prilavel_api.CallbackS2F37Ptr(callback_S2F37);
        public int send_s2f37(int ceed, ref int erack, PrilavelCallback.callback_s2f37 callback, uint upara)
        {
            TS2F37_attr_save attr = new TS2F37_attr_save();

            attr.callback = callback;
            attr.upara = upara;
            // Freed below on a negative return; otherwise callback_S2F37 takes it over and frees
            // it after calling the user's delegate.
            IntPtr sptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(attr));
            Marshal.StructureToPtr(attr, sptr, false);

            // The whole array and its count go in one call; before any add_ceid or clear, id_list
            // is null and count is 0.
            int errcode = prilavel_api.GemSendS2F37(eqid, id_list, count, ceed, ref erack, cback_s2f37, sptr);
            if (errcode < 0) Marshal.FreeCoTaskMem(sptr);
            return errcode;
        }
        static private int callback_S2F37(
            int eqid,
            int end_status,
            ref int erack,	// 0: CEED Accepted, 1: CEED not Accepted
            System.IntPtr save_ptr		// Call: Attributes Structure.
        )
        {
            // Reads back the delegate and upara stored by send_s2f37 before the block is freed at
            // the end.
            TS2F37_attr_save attr = (TS2F37_attr_save)Marshal.PtrToStructure(save_ptr, typeof(TS2F37_attr_save));

            attr.callback(eqid, end_status, ref erack, attr.upara);

            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }

        public int send_wait(int ceed, ref int erack)
        {
            int errcode = prilavel_api.GemSendS2F37(eqid, id_list, count, ceed, ref erack, null, IntPtr.Zero);
            return errcode;
        }
    }
}
