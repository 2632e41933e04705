/*
 * Sends a reply to a received message for one equipment id. The reply is stream 5, function 2, and
 * carries one acknowledge code item. response builds the message in a reused DshMessage with a
 * 32-byte buffer and sends it with dsh_lib.DshResponseSxFy against the given transaction id. It
 * then calls DshEngine.wait_rsp_sent with that id before returning the send result.
 */
using System;

namespace ObdeLia
{
    /////////////////////////////////////////////////////////
    //  DSHAX_S5F2_RESPONSE
    /////////////////////////////////////////////////////////
    /// <summary>
    /// The C# version of DSHAX_S5F2_RESPONSE.
    /// </summary>
    public class PrilavelS5F2Response : IDisposable
    {
        //  attribute
        public int eqid;

        /// <summary>
        /// Reused by every response call on this instance, together with text_ptr, so calls on one
        /// instance share this message state.
        /// </summary>
        private DshMessage prmsg = new DshMessage();
        private byte[] text_ptr = new byte[32];

        private bool disposed = false;

        public PrilavelS5F2Response()
        {
            new_up();
        }

        public PrilavelS5F2Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /// <summary>
        /// Runs only when Dispose was never called; logs 0 through Dispose and then -1 under id
        /// 139.
        /// </summary>
        ~PrilavelS5F2Response()
        {
            Dispose();
            PrilavelDebug.OutLogN(139, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(139, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(139, 1);
        }

        static public void reset_count()
        {
            PrilavelDebug.reset_trace_count(139);
        }

        static public int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(139, ref nc, ref dc, ref fc);
        }

        public int response(UInt32 trid, int ackc5)
        {
            // Resets prmsg as stream 5, function 2 with text_ptr as its 32-byte buffer before the
            // item is written.
            dsh_lib.DshSetupMsgForSend(ref prmsg, 5, 2, 0, text_ptr, 32);
            // Writes ackc5 as a single item with format code 8 and count 1.
            HSMS.D_PutItem(ref this.prmsg, 8, ref ackc5, 1);

            int rt = dsh_lib.DshResponseSxFy(this.eqid, trid, ref this.prmsg,
                        callback_def.cback_rsp);

            // Called after the send with the same trid, so response returns only after this step,
            // whatever rt is.
            DshEngine.wait_rsp_sent(trid);
            return rt;
        }
    }
}
