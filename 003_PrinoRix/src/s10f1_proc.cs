/*
 * Handles S10F1: decodes the terminal message, displays it, and answers S10F2 with ackc10 0, or 1
 * if decoding failed. rsp_mode chooses between the library's S10F2 response object (0) and a
 * hand-built reply message (any other value).
 */
using System;
using System.Runtime.InteropServices;

namespace PrinoRix
{
    class s10f1_proc
    {
        /// <summary>
        /// Static and initialised to 1, so the hand-built reply path runs unless something sets it
        /// to 0.
        /// </summary>
        static int rsp_mode = 1;

        private static void OutLog(string str) { DshLog.log(str + "\n"); }

        public static void s10f1(int eqid, UInt32 trid, ref ObdeLia.DshMessage smsg)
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
                OutLog("  !! S10F1 decode error");
                ackc10 = 1;
            }

            if (rsp_mode == 0)
            {
                ObdeLia.DshS10F2Response reply = new ObdeLia.DshS10F2Response(eqid);
                reply.response(trid, ackc10);
                tmsg.Dispose();
                reply.Dispose();
            }
            else
            {
                ObdeLia.DshMessage rmsg;
                rmsg = new ObdeLia.DshMessage();
                rmsg.stream   = (byte)10;
                rmsg.function = (byte)2;
                rmsg.wbit     = 0;

                // The 128-byte buffer backs the reply items and is freed right after send_response
                // returns, so the send must not keep using it.
                IntPtr buffer = Marshal.AllocCoTaskMem(128);

                rmsg.buffer = buffer;
                rmsg.length = 128;
                ObdeLia.HSMS.D_InitItemPut(ref rmsg);
                ObdeLia.HSMS.D_PutItem(ref rmsg, 0x08, ref ackc10, 1);

                ObdeLia.DshEquipment.send_response(eqid, trid, ref rmsg);

                Marshal.FreeCoTaskMem(buffer);
                tmsg.Dispose();
            }

        }
    }

}
