/*
 * Replies with S2F24 over a 32-byte buffer. response() sets up prmsg for stream 2, function 24 and
 * puts the single tiaack value with HSMS.D_PutItem. It sends the message for eqid and trid and
 * waits on DshEngine for that send to finish before returning its status. Nothing is allocated per
 * call, so nothing is freed. Lifetime events log under id 114.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS2F24Response : System.IDisposable
    {
        public int eqid;    /* PrilavelDevice class's list index number */
        private DshMessage prmsg = new DshMessage(); /* send item */
        /// <summary>
        /// Length 32 must match the size passed to DshSetupMsgForSend.
        /// </summary>
        private byte[] text_ptr = new byte[32];
        private bool disposed = false;
        /** Constructor **/
        /** new instance **/
        public PrilavelS2F24Response()
        {
            new_up();
        }

        /** new instance **/
        public PrilavelS2F24Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /* Destructor */
        ~PrilavelS2F24Response()
        {
            // Only undisposed instances get here; they log 0 through Dispose, then -1.
            Dispose();
            PrilavelDebug.OutLogN(114, -1);
        }

        public void Dispose()
        {
            if (!(this.disposed))
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(114, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(114, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(114);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(
            114, ref nc, ref dc, ref fc);
        }

        public int response(uint trid, int tiaack)
        {
            /* Request message setting */
            dsh_lib.DshSetupMsgForSend(
                ref this.prmsg, 2, 24, 0,
                this.text_ptr, 32);

        // tiaack is passed by ref but is itself a by-value parameter, so the caller never sees any
        // change made through it.
        HSMS.D_PutItem(ref prmsg, 8, ref tiaack, 1);
             
            /* S2F24 send (from device to EqInterface) */
            int rtn = dsh_lib.DshResponseSxFy(
                this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);

            /** S2F24送信完了待ち **/
            DshEngine.wait_rsp_sent(trid);

            // The status comes straight from PrilavelResponseSxFy.
            return rtn;
        }
    }
}
