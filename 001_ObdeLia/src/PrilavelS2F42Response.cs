/*
 * Sends the S2F42 reply over a 1024-byte buffer. response() sets up prmsg for stream 2, function
 * 42 and fills a TRCMD_HERR_INFO with hcack and count parameter name/ack pairs from a
 * PrilavelRCmdRsp. DshMakeS2F41HResponse builds the body, which is sent for eqid and trid. The
 * method waits on DshEngine for that send, then frees the info. Lifetime events log under id 121.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS2F42Response : System.IDisposable
    {
        public int eqid;    /* PrilavelDevice class's list index number */
        private DshMessage prmsg = new DshMessage(); /* send item */
        private byte[] text_ptr = new byte[1024];
        private bool disposed = false;
        /** Constructor **/
        /** new instance **/
        public PrilavelS2F42Response()
        {
            new_up();
        }

        /** new instance **/
        public PrilavelS2F42Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /* Destructor */
        ~PrilavelS2F42Response()
        {
            // Only undisposed instances reach this; they log 0 via Dispose, then -1.
            Dispose();
            PrilavelDebug.OutLogN(121, -1);
        }

        public void Dispose()
        {
            if (!(this.disposed))
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(121, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(121, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(121);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(
            121, ref nc, ref dc, ref fc);
        }

        public int response(uint trid, ref PrilavelRCmdRsp rsp_class)
        {
            /* Request message setting */
            dsh_lib.DshSetupMsgForSend(
                ref this.prmsg, 2, 42, 0,
                this.text_ptr, 1024);

            /* TRCMD_HERR_INFO 構造体を用意する */
            TRCMD_HERR_INFO trcmd_herr_info = new TRCMD_HERR_INFO();

            // count sets how many parameter entries the info holds. The loop must put exactly that
            // many and list must be at least that long; count 0 sends hcack alone.
            dsh_lib.DshInitTRCMD_HERR_INFO(
                ref trcmd_herr_info,
                rsp_class.hcack, rsp_class.count);
            int Nouse;
            for (Nouse = 0; Nouse < rsp_class.count; Nouse++)
            {
                // Nouse is passed as the position, so for count 2, list[0] goes in at 0 and
                // list[1] at 1.
                dsh_lib.DshPutTRCMD_HERR_PARA(
                    ref trcmd_herr_info, Nouse,
                    rsp_class.list[Nouse].cp_name,
                    rsp_class.list[Nouse].cp_ack);
            }
             
            /* Request message making (S2F42 message) */
            dsh_lib.DshMakeS2F41HResponse(
                ref trcmd_herr_info, ref this.prmsg, this.text_ptr, 1024);

            /* S2F42 send (from device to EqInterface) */
            int rtn = dsh_lib.DshResponseSxFy(
                this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);

            /** S2F42送信完了待ち **/
            DshEngine.wait_rsp_sent(trid);

            /* Data dispose */
            dsh_lib.DshFreeTRCMD_HERR_INFO(ref trcmd_herr_info);

            // The DshResponseSxFy status, captured before the wait.
            return rtn;
        }
    }
}
