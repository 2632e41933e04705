/*
 * Handles S16F11: decodes a process job, shows it, stores it with set(), and replies S16F12 with
 * the prjid and an ack. The ack comes from formAckSet slot 22 only when set() returns 0; otherwise
 * it is 0. Only an ack of exactly 1 notifies a workflow process waiting for a process job, which
 * receives the prjid through SV 8227, DshWpInfo and REQ_MSG_S16F11.
 */
using System;

namespace PrinoRix
{
    class s16f11_proc
    {
        private static void OutLog(string str) { DshLog.log(str + "\n"); }

        public static void s16f11(int eqid, UInt32 trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S16F11 : PRJob Create");

            ObdeLia.DshPrj prj = new ObdeLia.DshPrj(eqid);
            ObdeLia.DshS16Rsp rsp;

            int ackc10 = 0;
            int err_num = 0;

            int ei = prj.decode(ref smsg);
            if (ei == 0)
            {
                disp_prj_info.disp_DshPrj(ref prj);
                ei = prj.set();
                if (ei == 0)
                {
                    ackc10 = formAckSet.get_ack_data(22);
                }
                else
                {
                    ackc10 = 0x00;
                }


                // Errors are added when the ack is 0, not when it is nonzero: ack 0 gives three
                // errors with codes 3, 4 and 5, while ack 1 gives none.
                if (ackc10 == 0) { err_num = 3; }
                rsp = new ObdeLia.DshS16Rsp(prj.prjid, ackc10);
                for (int i = 0; i < err_num; i++)
                {
                    rsp.add_error(i + 3, "errtext-" + i);
                }
            }
            else
            {
                OutLog("  !! S16F11 decode error");
                // A decode failure replies with ack 0, a prjid of four spaces and one error with
                // code 5.
                ackc10 = 0x00;
                err_num = 1;
                rsp = new ObdeLia.DshS16Rsp("    ", ackc10);
                rsp.add_error(5, "S16F11 decode error");
            }

            ObdeLia.PrilavelS16F12Response reply = new ObdeLia.PrilavelS16F12Response(eqid);
            reply.response(trid, ref rsp);

            if (ackc10 == 0x01)
            {
                if (DshWpInfo.wp_proc != null)
                {
                    int val = DshWpInfo.get_proc_state();
                    if (val == DshWpInfo.SOPE_WAIT_FOR_PRJ)
                    {
                        ObdeLia.DshSV sv = new ObdeLia.DshSV(eqid, 8227u);
                        ei = sv.set_value(prj.prjid);
                        DshWpInfo.v_prjid = prj.prjid;
                        DshWpInfo.set_prjid(prj.prjid);
                        DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S16F11, 0, 0, IntPtr.Zero, IntPtr.Zero);
                    }
                }
            }

            prj.Dispose();
            rsp.Dispose();
            reply.Dispose();
        }


    }
}
