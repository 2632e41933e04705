/*
 * Handles S10F5, a multi-part terminal message: decodes it, displays it on success, and replies
 * S10F6 with ackc10 0, or 1 when decoding fails, disposing the request and response objects
 * afterwards.
 */
using System;

namespace PrinoRix
{
    class s10f5_proc
    {
        private static void OutLog(string str) { DshLog.log(str + "\n"); }

        public static void s10f5(int eqid, UInt32 trid, ref ObdeLia.DshMessage smsg)
        {
            int ackc10 = 0;
            ObdeLia.DshTermMultiMsg tmsg = new ObdeLia.DshTermMultiMsg();
            int ei = tmsg.decode(ref smsg);
            if (ei == 0)
            {
                disp_DshTMsg.disp_DshTermMultiMsg(ref tmsg);
            }
            else
            {
                OutLog("  !! S10F5 decode error");
                ackc10 = 1;
            }

            ObdeLia.DshS10F6Response reply = new ObdeLia.DshS10F6Response(eqid);
            reply.response(trid, ackc10);

            tmsg.Dispose();
            reply.Dispose();
        }

    }

}
