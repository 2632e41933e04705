/*
 * Sends the S1F16 reply over a 32-byte buffer. response() sets up prmsg for stream 1, function 16
 * and puts the one oflack value as the only item with HSMS.D_PutItem. It sends the message for
 * eqid and trid and waits on DshEngine until that send is done. No info structure is built, so
 * there is nothing to free. Lifetime events log under id 107.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS1F16Response : System.IDisposable
    {
        public int eqid;    /* PrilavelDevice class's list index number */
        private DshMessage prmsg = new DshMessage(); /* send item */
        /// <summary>
        /// 32 bytes, matching the size passed to DshSetupMsgForSend in response().
        /// </summary>
        private byte[] text_ptr = new byte[32];
        private bool disposed = false;
        /** Constructor **/
        /** new instance **/
        public PrilavelS1F16Response()
        {
            new_up();
        }

        /** new instance **/
        public PrilavelS1F16Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /* Destructor */
        ~PrilavelS1F16Response()
        {
            // Runs only for undisposed instances; logs 0 through Dispose, then -1.
            Dispose();
            PrilavelDebug.OutLogN(107, -1);
        }

        public void Dispose()
        {
            if (!(this.disposed))
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(107, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(107, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(107);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(
            107, ref nc, ref dc, ref fc);
        }

        public int response(uint trid, int oflack)
        {
            /* Request message setting */
            dsh_lib.DshSetupMsgForSend(
                ref this.prmsg, 1, 16, 0,
                this.text_ptr, 32);

        // oflack is the method's own copy, so whatever D_PutItem writes through the ref stays here
        // and never reaches the caller.
        HSMS.D_PutItem(ref prmsg, 8, ref oflack, 1);
             
            /* S1F16 send (from device to EqInterface) */
            int rtn = dsh_lib.DshResponseSxFy(
                this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);

            /** S1F16送信完了待ち **/
            DshEngine.wait_rsp_sent(trid);

            // The status comes straight from PrilavelResponseSxFy.
            return rtn;
        }
    }
}
