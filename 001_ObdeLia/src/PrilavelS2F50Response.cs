/*
 * Builds the S2F50 reply for transaction trid from a PrilavelRCmdRsp and sends it. The reply
 * carries an overall hcack and, per parameter, its cp_name and cp_ack. response sets up prmsg over
 * the class-owned 1024-byte text_ptr, fills a native TERCMD_HERR_INFO, and encodes it into prmsg.
 * It then sends the reply and waits until DshEngine reports it sent before freeing the native
 * data. Construction and Dispose only log to PrilavelDebug trace counts.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS2F50Response : IDisposable
    {
        public int                  eqid;
        private DshMessage          prmsg = new DshMessage();
        private byte[]              text_ptr = new byte[1024];
        private bool                disposed = false;

        public PrilavelS2F50Response()
        {
            new_up();
        }

        public PrilavelS2F50Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        ~PrilavelS2F50Response()
        {
            Dispose();

            PrilavelDebug.OutLogN(129, -1);
        }

        public void Dispose()
        {
            if (!disposed)
            {
                System.GC.SuppressFinalize(this);

                disposed = true;
                PrilavelDebug.OutLogN(129, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(129, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(129);
        }

        public static int  get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(129, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// rsp_class.list must hold at least count entries. With count 0 only hcack is sent.
        /// </summary>
        public int response(uint trid, ref PrilavelRCmdRsp rsp_class)
        {
            dsh_lib.DshSetupMsgForSend( ref prmsg, 2, 50, 0, text_ptr, 1024);

            TERCMD_HERR_INFO spinfo = new TERCMD_HERR_INFO();
            dsh_lib.DshInitTERCMD_HERR_INFO(ref spinfo, rsp_class.hcack, rsp_class.count);

            for (int i = 0; i < rsp_class.count; i++)
            {
                // Each parameter is stored at slot i, which the init call sized from
                // rsp_class.count.
                dsh_lib.DshPutTERCMD_HERR_PARA(ref spinfo, i,
                                               rsp_class.list[i].cp_name,
                                               rsp_class.list[i].cp_ack);
            }

            dsh_lib.DshMakeS2F49Response(ref spinfo, ref prmsg, text_ptr, 1024);

            int rart = dsh_lib.DshResponseSxFy(eqid, trid, ref prmsg, callback_def.cback_rsp);

            // Blocks until the reply for trid is reported sent. The native parameter data is freed
            // only after that, and the send result is returned unchanged.
            DshEngine.wait_rsp_sent(trid);

            dsh_lib.DshFreeTERCMD_HERR_INFO(ref spinfo);

            return rart;
        }
    }
}
