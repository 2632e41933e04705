/*
 * Builds the S2F44 reply for the received transaction trid from a DshSpoolRsp and sends it. The
 * reply carries an overall rsack and, per stream, its stream id, strack and function codes.
 * response sets up prmsg over the class-owned text_ptr buffer, fills a native TSPOOL_ERR_INFO
 * stream by stream, encodes it into prmsg, and sends it. It waits until DshEngine reports the
 * reply sent before freeing the native list. Construction and Dispose only update PrilavelDebug
 * trace counts.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS2F44Response : IDisposable
    {
        public int                  eqid;
        private DshMessage          prmsg = new DshMessage();
        /// <summary>
        /// Reused as the encode buffer on every response call. Its length must match the 1024
        /// passed to the setup and make calls.
        /// </summary>
        private byte[]              text_ptr = new byte[1024];
        private bool                disposed = false;

        public PrilavelS2F44Response()
        {
            new_up();
        }

        public PrilavelS2F44Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        ~PrilavelS2F44Response()
        {
            Dispose();

            PrilavelDebug.OutLogN(123, -1);
        }

        public void Dispose()
        {
            if (!disposed)
            {
                System.GC.SuppressFinalize(this);

                disposed = true;
                PrilavelDebug.OutLogN(123, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(123, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(123);
        }

        public static int  get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(123, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// rsp_class.list must hold at least count units, and each unit's func_list at least its
        /// own count entries, because both loops index them directly.
        /// </summary>
        public int response(uint trid, ref DshSpoolRsp rsp_class)
        {
            dsh_lib.DshSetupMsgForSend( ref prmsg, 2, 44, 0, text_ptr, 1024);

            TSPOOL_ERR_INFO spinfo = new TSPOOL_ERR_INFO();
            dsh_lib.DshInitTSPOOL_ERR_INFO(ref spinfo, rsp_class.rsack, rsp_class.count);

            TSTRE_ERR_INFO stre;

            for (int i = 0; i < rsp_class.count; i++)
            {
                stre = new TSTRE_ERR_INFO();
                dsh_lib.DshInitTSTRE_ERR_INFO(ref stre,
                                              rsp_class.list[i].strack,
                                              rsp_class.list[i].stream,
                                              rsp_class.list[i].count);

                for (int j = 0; j < rsp_class.list[i].count; j++)
                {
                    dsh_lib.DshPutTSTRE_ERR_INFO(ref stre,
                                                 rsp_class.list[i].func_list[j], 1);
                }

                dsh_lib.DshPutTSPOOL_ERR_INFO(ref spinfo, ref stre);
                // Each stream's native block is released right after it is appended; only spinfo
                // lives until after the send.
                dsh_lib.DshFreeTSTRE_ERR_INFO(ref stre);
            }

            dsh_lib.DshMakeS2F43Response(ref spinfo, ref prmsg, text_ptr, 1024);

            int rart = dsh_lib.DshResponseSxFy(eqid, trid, ref prmsg, callback_def.cback_rsp);

            // Blocks until the engine reports the reply for trid sent. spinfo is freed only after
            // that, and the DshResponseSxFy result is returned whatever it is.
            DshEngine.wait_rsp_sent(trid);

            dsh_lib.DshFreeTSPOOL_ERR_INFO(ref spinfo);

            return rart;
        }
    }
}
