/*
 * Sends a reply to a received message for one equipment id. The reply is stream 6, function 2, and
 * carries one acknowledge code item. response reuses one DshMessage and 32-byte buffer for every
 * call on the instance and sends the reply through dsh_lib.DshResponseSxFy for the given
 * transaction id. It then calls DshEngine.wait_rsp_sent for that id and returns the send result.
 */
using System;

namespace ObdeLia
{
    /////////////////////////////////////////////////////////
    //  DSHAX_S6F2_RESPONSE
    /////////////////////////////////////////////////////////
    /// <summary>
    /// The C# version of DSHAX_S6F2_RESPONSE.
    /// </summary>
    public class PrilavelS6F2Response : IDisposable
    {
        //  attribute
        public int eqid;

        /// <summary>
        /// Reused across response calls together with text_ptr, so calls on one instance share
        /// message state.
        /// </summary>
        private DshMessage prmsg = new DshMessage();
        private byte[] text_ptr = new byte[32];

        private bool disposed = false;

        public PrilavelS6F2Response()
        {
            new_up();
        }

        public PrilavelS6F2Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /// <summary>
        /// Runs only when Dispose was not called; logs 0 via Dispose and then -1 under id 147.
        /// </summary>
        ~PrilavelS6F2Response()
        {
            Dispose();
            PrilavelDebug.OutLogN(147, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(147, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(147, 1);
        }

        static public void reset_count()
        {
            PrilavelDebug.reset_trace_count(147);
        }

        static public int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(147, ref nc, ref dc, ref fc);
        }

        public int response(UInt32 trid, int ackc6)
        {
            // Resets prmsg as stream 6, function 2 over the 32-byte text_ptr buffer.
            dsh_lib.DshSetupMsgForSend(ref prmsg, 6, 2, 0, text_ptr, 32);
            // Writes ackc6 as a single item with format code 8 and count 1.
            HSMS.D_PutItem(ref this.prmsg, 8, ref ackc6, 1);

            int rt = dsh_lib.DshResponseSxFy(this.eqid, trid, ref this.prmsg,
                        callback_def.cback_rsp);

            // Follows the send with the same trid on every path before rt is returned.
            DshEngine.wait_rsp_sent(trid);
            return rt;
        }
    }
}
