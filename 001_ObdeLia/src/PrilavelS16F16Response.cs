/*
 * Sends the S16F16 reply for several projects. response() sets up prmsg for stream 16, function 16
 * over a 4096-byte buffer and declares prj_count, acka and err_count in a TPRJ_ERR_INFO. It then
 * puts every project id, then every error entry, from a DshS16MultiPrjRsp. DshMakeS16F15Response
 * builds the body, which is sent, and the info is freed after the send of trid is reported done.
 * Lifetime events log under id 93.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS16F16Response : System.IDisposable
    {
        public int eqid;    /* PrilavelDevice class's list index number */
        private DshMessage prmsg = new DshMessage(); /* send item */
        /// <summary>
        /// Its 4096 length must match both sizes passed in response().
        /// </summary>
        private byte[] text_ptr = new byte[4096];
        private bool disposed = false;
        /** Constructor **/
        /** new instance **/
        public PrilavelS16F16Response()
        {
            new_up();
        }

        /** new instance **/
        public PrilavelS16F16Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /* Destructor */
        ~PrilavelS16F16Response()
        {
            // Reached only if Dispose was never called; logs 0 through Dispose and then -1.
            Dispose();
            PrilavelDebug.OutLogN(93, -1);
        }

        public void Dispose()
        {
            if (!(this.disposed))
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(93, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(93, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(93);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(
            93, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Waits for the send to finish and returns the PrilavelResponseSxFy status.
        /// </summary>
        public int response(uint trid, ref DshS16MultiPrjRsp rsp_class)
        {
            /* Request message setting */
            dsh_lib.DshSetupMsgForSend(
                ref this.prmsg, 16, 16, 0,
                this.text_ptr, 4096);

            /* TPRJ_ERR_INFO 構造体を用意する */
            TPRJ_ERR_INFO tprj_err_info = new TPRJ_ERR_INFO();

            // The two loops below must put exactly the counts given here. For example, prj_count 2
            // and err_count 1 gives two project id puts followed by one error put.
            dsh_lib.DshInitTPRJ_ERR_INFO(
                ref tprj_err_info,
                rsp_class.prj_count, rsp_class.acka, rsp_class.err_count);
            int Nouse;
            for (Nouse = 0; Nouse < rsp_class.prj_count; Nouse++)
            {
                dsh_lib.DshPutTPRJ_ERR_PRJID(
                    ref tprj_err_info, rsp_class.prj_list[Nouse]);
            }
            // Project ids go in before errors. prj_list and err_list must each be at least as long
            // as their counts.
            for (Nouse = 0; Nouse < rsp_class.err_count; Nouse++)
            {
                dsh_lib.DshPutTPRJ_ERR_INFO(
                    ref tprj_err_info,
                    rsp_class.err_list[Nouse].errcode,
                    rsp_class.err_list[Nouse].errtext);
            }
             
            /* Request message making (S16F16 message) */
            dsh_lib.DshMakeS16F15Response(
                ref tprj_err_info, ref this.prmsg, this.text_ptr, 4096);

            /* S16F16 send (from device to EqInterface) */
            int rtn = dsh_lib.DshResponseSxFy(
                this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);

            /** S16F16送信完了待ち **/
            DshEngine.wait_rsp_sent(trid);

            /* Data dispose */
            dsh_lib.DshFreeTPRJ_ERR_INFO(ref tprj_err_info);

            // The DshResponseSxFy status, captured before the wait.
            return rtn;
        }
    }
}
