/*
 * Collects event IDs, each with its own list of report IDs, and sends them to the equipment given
 * by eqid through the native GemSendS2F35 call. Callers fill it with add_ceid and add_rpid. They
 * then use send or send_s2f35 to get the reply through a delegate, or send_wait to pass none. Each
 * send rebuilds the shared native tce_list from list and frees it before returning, so the managed
 * list can be sent again.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public class PrilavelS2F35Send : IDisposable
    {
        #region 송신정보 선언	
        /// <summary>
        /// Only the first count slots are used; add_ceid grows the array by one slot each time, and
        /// clear disposes each used entry.
        /// </summary>
        public PrilavelCeRpList[] list;
        public int eqid = 0;
        public int count = 0;
        #endregion

        #region 내부 변수
        private TCE_LIST tce_list = new TCE_LIST();
        private bool disposed = false;
        #endregion

        public PrilavelS2F35Send() { new_up(); }
        public PrilavelS2F35Send(int eqid) { this.eqid = eqid; new_up(); }
        /// <summary>
        /// Calls Dispose so entries are released even if the caller never disposed; logs -1 here,
        /// against 1 at construction and 0 in Dispose.
        /// </summary>
        ~PrilavelS2F35Send() { Dispose(); PrilavelDebug.OutLogN(_file_.S2F35_Send, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(_file_.S2F35_Send, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(_file_.S2F35_Send, 1); }
        static public void reset_count() { PrilavelDebug.reset_trace_count(_file_.S2F35_Send); }
        static public int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(_file_.S2F35_Send, ref nc, ref dc, ref fc); }

        public void clear()
        {
            for (int i = 0; i < count; i++) list[i].Dispose();
            count = 0;
            Array.Resize(ref list, 0);
        }
        public void add_ceid(uint ceid)
        {
            Array.Resize(ref list, count + 1);
            list[count] = new PrilavelCeRpList(ceid);
            count++;
        }
        public int add_rpid(int index, uint rpid)
        {
            // Rejects an index of count or more: with two events added, index 2 returns -1 while
            // index 1 takes the report ID.
            if (index >= count) return -1;
            list[index].add_rpid(rpid);
            return 0;
        }
        public int send(ref int lrack, PrilavelCallback.callback_s2f35 callback, uint upara)
        {
            return send_s2f35(ref lrack, callback, upara);
        }
        public struct TS2F35_attr_save
        {
            public uint upara;
            public PrilavelCallback.callback_s2f35 callback;
        }
        /// <summary>
        /// Static so the delegate handed to native code stays reachable and is not collected while
        /// a reply is pending.
        /// </summary>
        private static prilavel_api.CallbackS2F35Ptr cback_s2f35 = new prilavel_api.CallbackS2F35Ptr(callback_S2F35);
        public int send_s2f35(ref int lrack, PrilavelCallback.callback_s2f35 callback, uint upara)
        {
            TS2F35_attr_save attr = new TS2F35_attr_save();

            attr.callback = callback;
            attr.upara = upara;
            // This block carries the delegate and upara to callback_S2F35. It is freed just below
            // on a negative return, otherwise by the callback after it runs.
            IntPtr sptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(attr));
            Marshal.StructureToPtr(attr, sptr, false);

            #region Initialize and create structures needed for function.
            // Example: event A with three report IDs and event B with none give one init for two
            // links, three DshAddTCE_LINK calls on link 0 and none on link 1.
            dsh_lib.DshInitTCE_LIST(ref tce_list, count);
            if (count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    dsh_lib.DshInitTCE_LINK(ref tce_list, i, list[i].ceid, list[i].count);
                    for (int j = 0; j < list[i].count; j++)
                    {
                        dsh_lib.DshAddTCE_LINK(ref tce_list, i, list[i].rp_list[j]);
                    }
                }
            }
            #endregion
            int errcode = prilavel_api.GemSendS2F35(eqid, ref tce_list, ref lrack, cback_s2f35, sptr);
            if (errcode < 0) Marshal.FreeCoTaskMem(sptr);

            #region Free structures
            dsh_lib.DshFreeTCE_LIST(ref tce_list);
            #endregion
            return errcode;
        }
        static private int callback_S2F35(
                int eqid,
                int end_status,
                ref int lrack,	// 0: Accepted, else: TCE_XXXX;
                System.IntPtr save_ptr	// Call: Attributes Structure.
        )
        {
            TS2F35_attr_save attr = (TS2F35_attr_save)Marshal.PtrToStructure(save_ptr, typeof(TS2F35_attr_save));

            attr.callback(eqid, end_status, ref lrack, attr.upara);

            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }

        public int send_wait(ref int lrack)
        {
            #region Initialize and create structures needed for function.
            dsh_lib.DshInitTCE_LIST(ref tce_list, count);
            if (count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    dsh_lib.DshInitTCE_LINK(ref tce_list, i, list[i].ceid, list[i].count);
                    for (int j = 0; j < list[i].count; j++)
                    {
                        dsh_lib.DshAddTCE_LINK(ref tce_list, i, list[i].rp_list[j]);
                    }
                }
            }
            #endregion
            // No delegate or save pointer is passed, so only tce_list needs freeing afterwards.
            int errcode = prilavel_api.GemSendS2F35(eqid, ref tce_list, ref lrack, null, IntPtr.Zero);

            #region Free structures
            dsh_lib.DshFreeTCE_LIST(ref tce_list);
            #endregion
            return errcode;
        }
    }
}
