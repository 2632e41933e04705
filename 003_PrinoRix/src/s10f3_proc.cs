/*
 * Handles S10F3 by decoding the terminal message and displaying it, then answers S10F4 through the
 * library response object with ackc10 0 on success or 1 on a decode error; both objects are
 * disposed after the reply.
 */
using System;

namespace PrinoRix
{
    class s10f3_proc
    {
        private static void OutLog(string str) { DshLog.log(str + "\n"); }

        public static void s10f3(int eqid, UInt32 trid, ref ObdeLia.DshMessage smsg)
        {
            int ackc10 = 0;
            ObdeLia.DshTermMsg tmsg = new ObdeLia.DshTermMsg();
            int ei = tmsg.decode(ref smsg);
            if (ei == 0)
            {
                disp_DshTMsg.disp_DshTermMsg(ref tmsg);
            }
            else
            {
                OutLog("  !! S10F3 decode error");
                ackc10 = 1;
            }

            ObdeLia.DshS10F4Response reply = new ObdeLia.DshS10F4Response(eqid);
            reply.response(trid, ackc10);

            tmsg.Dispose();
            reply.Dispose();
        }

    }

}
