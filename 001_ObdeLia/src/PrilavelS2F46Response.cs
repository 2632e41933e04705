/*
 * Builds the S2F46 reply for transaction trid from a PrilavelLimitRspList and sends it. The reply
 * carries an overall vlaack and, per variable, its vid, lvack and pairs of limit id and limit ack.
 * response sets up prmsg over the class-owned 1024-byte text_ptr, builds a native TLIMIT_ERR_LIST
 * entry by entry, and encodes it into prmsg. It then sends the reply and waits until DshEngine
 * reports it sent before freeing the list. Construction, Dispose and the finalizer only log to
 * PrilavelDebug trace counts.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS2F46Response : IDisposable
    {
        public int                  eqid;
        private DshMessage          prmsg = new DshMessage();
        private byte[]              text_ptr = new byte[1024];
        private bool                disposed = false;

        public PrilavelS2F46Response()
        {
            new_up();
        }

        public PrilavelS2F46Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        ~PrilavelS2F46Response()
        {
            Dispose();

            PrilavelDebug.OutLogN(125, -1);
        }

        public void Dispose()
        {
            if (!disposed)
            {
                System.GC.SuppressFinalize(this);

                disposed = true;
                PrilavelDebug.OutLogN(125, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(125, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(125);
        }

        public static int  get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(125, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// list must hold at least count entries. In each entry, limit_id and limitack are read as
        /// parallel arrays, so both need at least that entry's count elements.
        /// </summary>
        public int response(uint trid, ref PrilavelLimitRspList rsp_class)
        {
            dsh_lib.DshSetupMsgForSend( ref prmsg, 2, 46, 0, text_ptr, 1024);

            TLIMIT_ERR_LIST erlist = new TLIMIT_ERR_LIST();
            dsh_lib.DshInitTLIMIT_ERR_LIST(ref erlist, rsp_class.vlaack, rsp_class.count);

            TLIMIT_ERR_INFO limit_err;

            for (int i = 0; i < rsp_class.count; i++)
            {
                limit_err = new TLIMIT_ERR_INFO();
                dsh_lib.DshInitTLIMIT_ERR_INFO(ref limit_err,
                                              rsp_class.list[i].vid,
                                              rsp_class.list[i].lvack,
                                              rsp_class.list[i].count);

                // Pairs share the index j: for example, limit_id {1,2} with limitack {0,3} adds
                // (1,0) and then (2,3).
                for (int j = 0; j < rsp_class.list[i].count; j++)
                {
                    dsh_lib.DshPutTLIMIT_ERR_ID(ref limit_err,
                                                rsp_class.list[i].limit_id[j],
                                                rsp_class.list[i].limitack[j]);
                }

                dsh_lib.DshPutTLIMIT_ERR_LIST(ref erlist, ref limit_err);
            }

            dsh_lib.DshMakeS2F45Response(ref erlist, ref prmsg, text_ptr, 1024);

            int rart = dsh_lib.DshResponseSxFy(eqid, trid, ref prmsg, callback_def.cback_rsp);

            // Blocks until the engine reports the reply for trid sent. erlist is freed only after
            // that, and the send result is returned unchanged.
            DshEngine.wait_rsp_sent(trid);

            dsh_lib.DshFreeTLIMIT_ERR_LIST(ref erlist);

            return rart;
        }
    }
}
