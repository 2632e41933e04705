/*
 * Sends a reply to a received message for one equipment id. The reply is stream 6, function 12,
 * and carries one acknowledge code item. response reuses one DshMessage and 32-byte buffer for
 * every call, sends the reply with dsh_lib.DshResponseSxFy for the given transaction id, and then
 * calls DshEngine.wait_rsp_sent for that id. The send result is returned unchanged.
 */
using System;

namespace ObdeLia
{
    /////////////////////////////////////////////////////////
    //  DSHAX_S6F12_RESPONSE
    /////////////////////////////////////////////////////////
    /// <summary>
    /// The C# version of DSHAX_S6F12_RESPONSE.
    /// </summary>
    public class PrilavelS6F12Response : IDisposable
    {
        //  attribute
        public int eqid;

        /// <summary>
        /// Shared by all response calls on this instance along with text_ptr.
        /// </summary>
        private DshMessage prmsg = new DshMessage();
        private byte[] text_ptr = new byte[32];

        private bool disposed = false;

        public PrilavelS6F12Response()
        {
            new_up();
        }

        public PrilavelS6F12Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /// <summary>
        /// Runs only when Dispose was not called; logs 0 through Dispose, then -1 under id 143.
        /// </summary>
        ~PrilavelS6F12Response()
        {
            Dispose();
            PrilavelDebug.OutLogN(143, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(143, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(143, 1);
        }

        static public void reset_count()
        {
            PrilavelDebug.reset_trace_count(143);
        }

        static public int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(143, ref nc, ref dc, ref fc);
        }

        public int response(UInt32 trid, int ackc6)
        {
            // Reinitialises prmsg as stream 6, function 12 over the 32-byte text_ptr buffer.
            dsh_lib.DshSetupMsgForSend(ref prmsg, 6, 12, 0, text_ptr, 32);
            // Puts ackc6 in as one item of format code 8 with count 1.
            HSMS.D_PutItem(ref this.prmsg, 8, ref ackc6, 1);

            int rt = dsh_lib.DshResponseSxFy(this.eqid, trid, ref this.prmsg,
                        callback_def.cback_rsp);

            // Always reached after the send, with the same trid, before rt is returned.
            DshEngine.wait_rsp_sent(trid);
            return rt;
        }
    }
}
