/*
 * Replies to a single-project request with S16F12, over a 4096-byte buffer. response() prepares
 * prmsg for stream 16, function 12 and builds a TPRJ_ERR_INFO holding one project id, acka and
 * count error entries from a DshS16Rsp. dsh_lib makes and sends the message, and frees the info
 * after DshEngine reports the send for trid finished. Instance lifetime is logged to PrilavelDebug
 * under id 91.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS16F12Response : System.IDisposable
    {
        public int eqid;    /* PrilavelDevice class's list index number */
        private DshMessage prmsg = new DshMessage(); /* send item */
        /// <summary>
        /// Must stay 4096 long to match both sizes passed in response().
        /// </summary>
        private byte[] text_ptr = new byte[4096];
        private bool disposed = false;
        /** Constructor **/
        /** new instance **/
        public PrilavelS16F12Response()
        {
            new_up();
        }

        /** new instance **/
        public PrilavelS16F12Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /* Destructor */
        ~PrilavelS16F12Response()
        {
            // Only undisposed instances get here; they log 0 via Dispose, then -1.
            Dispose();
            PrilavelDebug.OutLogN(91, -1);
        }

        public void Dispose()
        {
            if (!(this.disposed))
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(91, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(91, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(91);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(
            91, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Waits for the send to finish and returns the PrilavelResponseSxFy status.
        /// </summary>
        public int response(uint trid, ref DshS16Rsp rsp_class)
        {
            /* Request message setting */
            dsh_lib.DshSetupMsgForSend(
                ref this.prmsg, 16, 12, 0,
                this.text_ptr, 4096);

            /* TPRJ_ERR_INFO 構造体を用意する */
            TPRJ_ERR_INFO tprj_err_info = new TPRJ_ERR_INFO();

            // Passes 1 where the S16F16 reply passes prj_count, matching the single
            // DshPutTPRJ_ERR_PRJID call that follows.
            dsh_lib.DshInitTPRJ_ERR_INFO(
                ref tprj_err_info,
                1, rsp_class.acka, rsp_class.count);
            dsh_lib.DshPutTPRJ_ERR_PRJID(ref tprj_err_info, rsp_class.prjid);
            int Nouse;
            // Exactly count entries must be put to match the init call. Count 0 leaves only acka
            // and the project id.
            for (Nouse = 0; Nouse < rsp_class.count; Nouse++)
            {
                dsh_lib.DshPutTPRJ_ERR_INFO(
                    ref tprj_err_info,
                    rsp_class.list[Nouse].errcode,
                    rsp_class.list[Nouse].errtext);
            }
             
            /* Request message making (S16F12 message) */
            dsh_lib.DshMakeS16F11Response(
                ref tprj_err_info, ref this.prmsg, this.text_ptr, 4096);

            /* S16F12 send (from device to EqInterface) */
            int rtn = dsh_lib.DshResponseSxFy(
                this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);

            /** S16F12送信完了待ち **/
            DshEngine.wait_rsp_sent(trid);

            /* Data dispose */
            dsh_lib.DshFreeTPRJ_ERR_INFO(ref tprj_err_info);

            // Status from DshResponseSxFy, returned after the wait and the free.
            return rtn;
        }
    }
}
