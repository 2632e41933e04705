/*
 * Sends the S16F28 reply over a 4096-byte buffer. response() sets up prmsg for stream 16, function
 * 28 and initialises a TCJ_CMD_ERR_INFO from acka, err_flag and one errcode/errtext pair of a
 * DshS16F27Rsp. DshMakeS16F27Response builds the body, which is sent. The method then waits on
 * DshEngine for the send of trid and frees the info. Lifetime events log under id 100.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS16F28Response : System.IDisposable
    {
        public int eqid;    /* PrilavelDevice class's list index number */
        private DshMessage prmsg = new DshMessage(); /* send item */
        /// <summary>
        /// Its 4096 length must equal both sizes passed in response().
        /// </summary>
        private byte[] text_ptr = new byte[4096];
        private bool disposed = false;
        /** Constructor **/
        /** new instance **/
        public PrilavelS16F28Response()
        {
            new_up();
        }

        /** new instance **/
        public PrilavelS16F28Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /* Destructor */
        ~PrilavelS16F28Response()
        {
            // Reached only if Dispose was never called; logs 0 through Dispose, then -1.
            Dispose();
            PrilavelDebug.OutLogN(100, -1);
        }

        public void Dispose()
        {
            if (!(this.disposed))
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(100, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(100, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(100);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(
            100, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Waits for the send to finish and returns the PrilavelResponseSxFy status.
        /// </summary>
        public int response(uint trid, ref DshS16F27Rsp rsp_class)
        {
            /* Request message setting */
            dsh_lib.DshSetupMsgForSend(
                ref this.prmsg, 16, 28, 0,
                this.text_ptr, 4096);

            /* TCJ_CMD_ERR_INFO 構造体を用意する */
            TCJ_CMD_ERR_INFO tcj_cmd_err_info = new TCJ_CMD_ERR_INFO();

            // No put loop follows: everything, including the single error code and text, goes in
            // through this one call, with err_flag passed alongside them.
            dsh_lib.DshInitTCJ_CMD_ERR_INFO(
                ref tcj_cmd_err_info,
                rsp_class.acka, rsp_class.err_flag, rsp_class.errcode,
                rsp_class.errtext);
             
            /* Request message making (S16F28 message) */
            dsh_lib.DshMakeS16F27Response(
                ref tcj_cmd_err_info, ref this.prmsg, this.text_ptr, 4096);

            /* S16F28 send (from device to EqInterface) */
            int rtn = dsh_lib.DshResponseSxFy(
                this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);

            /** S16F28送信完了待ち **/
            DshEngine.wait_rsp_sent(trid);

            /* Data dispose */
            dsh_lib.DshFreeTCJ_CMD_ERR_INFO(ref tcj_cmd_err_info);

            // Status from DshResponseSxFy, kept before the wait and returned after the free.
            return rtn;
        }
    }
}
