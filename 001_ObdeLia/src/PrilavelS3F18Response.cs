/*
 * Builds the S3F18 reply for transaction trid from a DshCarActionRsp and sends it. The reply
 * carries caack and a list of pairs of error code and error text. response sets up prmsg over the
 * class-owned text_ptr buffer, fills a native TCACT_ERR_INFO by index, and encodes it. It then
 * sends the reply and waits until DshEngine reports it sent before freeing the native data.
 * Construction, Dispose and the finalizer only log to PrilavelDebug trace counts.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS3F18Response : IDisposable
    {
        public int                  eqid;
        private DshMessage          prmsg = new DshMessage();
        /// <summary>
        /// 1034 bytes, and the same 1024+10 is passed to both the setup and the make calls, so all
        /// three must change together.
        /// </summary>
        private byte[]              text_ptr = new byte[1024+10];
        private bool                disposed = false;

        public PrilavelS3F18Response()
        {
            new_up();
        }

        public PrilavelS3F18Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        ~PrilavelS3F18Response()
        {
            Dispose();

            PrilavelDebug.OutLogN(131, -1);
        }

        public void Dispose()
        {
            if (!disposed)
            {
                System.GC.SuppressFinalize(this);

                disposed = true;
                PrilavelDebug.OutLogN(131, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(131, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(131);
        }

        public static int  get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(131, ref nc, ref dc, ref fc);
        }

        public int response(uint trid, ref DshCarActionRsp rsp_class)
        {
            dsh_lib.DshSetupMsgForSend( ref prmsg, 3, 18, 0, text_ptr, 1024+10);

            TCACT_ERR_INFO spinfo = new TCACT_ERR_INFO();
            // count is read once and used both to size the native list and to bound the loop, so
            // list needs at least that many entries.
            int count = rsp_class.count;
            dsh_lib.DshInitTCACT_ERR_INFO(ref spinfo, rsp_class.caack, count);
            for (int i = 0; i < count; i++)
            {
                dsh_lib.DshPutTCACT_ERR_INFO(ref spinfo, i,
                                               rsp_class.list[i].errcode,
                                               rsp_class.list[i].errtext);
            }

            dsh_lib.DshMakeS3F17Response(ref spinfo, ref prmsg, text_ptr, 1024+10);

            int rart = dsh_lib.DshResponseSxFy(eqid, trid, ref prmsg, callback_def.cback_rsp);

            // Blocks until the engine reports the reply for trid sent. spinfo is freed only after
            // that.
            DshEngine.wait_rsp_sent(trid);

            dsh_lib.DshFreeTCACT_ERR_INFO(ref spinfo);

            return rart;
        }
    }
}
