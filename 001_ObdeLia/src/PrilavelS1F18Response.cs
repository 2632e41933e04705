/*
 * Answers with S1F18 over a 32-byte buffer. response() prepares prmsg for stream 1, function 18
 * and adds the single onlack value through HSMS.D_PutItem. It sends the message for eqid and trid
 * and blocks until DshEngine reports that send finished. There is no info structure, so nothing is
 * freed afterwards. Lifetime events log under id 109.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS1F18Response : System.IDisposable
    {
        public int eqid;    /* PrilavelDevice class's list index number */
        private DshMessage prmsg = new DshMessage(); /* send item */
        /// <summary>
        /// Its 32-byte length must equal the size given to DshSetupMsgForSend.
        /// </summary>
        private byte[] text_ptr = new byte[32];
        private bool disposed = false;
        /** Constructor **/
        /** new instance **/
        public PrilavelS1F18Response()
        {
            new_up();
        }

        /** new instance **/
        public PrilavelS1F18Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /* Destructor */
        ~PrilavelS1F18Response()
        {
            // Reached only when Dispose was skipped; logs 0 via Dispose, then -1.
            Dispose();
            PrilavelDebug.OutLogN(109, -1);
        }

        public void Dispose()
        {
            if (!(this.disposed))
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(109, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(109, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(109);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(
            109, ref nc, ref dc, ref fc);
        }

        public int response(uint trid, int onlack)
        {
            /* Request message setting */
            dsh_lib.DshSetupMsgForSend(
                ref this.prmsg, 1, 18, 0,
                this.text_ptr, 32);

        // onlack is a by-value parameter, so a write through this ref changes only the local copy,
        // not the caller's variable.
        HSMS.D_PutItem(ref prmsg, 8, ref onlack, 1);
             
            /* S1F18 send (from device to EqInterface) */
            int rtn = dsh_lib.DshResponseSxFy(
                this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);

            /** S1F18送信完了待ち **/
            DshEngine.wait_rsp_sent(trid);

            // The status comes straight from PrilavelResponseSxFy.
            return rtn;
        }
    }
}
