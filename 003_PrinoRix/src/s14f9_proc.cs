/*
 * Handles S14F9 for a control job: decodes and stores it, then replies S14F10 with an ack from
 * formAckSet slot 16. After a zero ack, a workflow process waiting for a control job receives the
 * cjid through SV 8229, DshWpInfo and REQ_MSG_S14F9. When there is no workflow process, the job is
 * displayed instead.
 */
using System;

namespace PrinoRix
{
    class s14f9_proc
    {
        private static void OutLog(string str) { DshLog.log(str + "\n"); }

        public static void s14f9(int eqid, UInt32 trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S14F9 : Create Object Request(Cj)");

            ObdeLia.ControlJob req_cj         = new ObdeLia.ControlJob(eqid);
            ObdeLia.ControlJobResponse rsp           = new ObdeLia.ControlJobResponse();
            ObdeLia.DshS14F10Response reply = new ObdeLia.DshS14F10Response(eqid);

            int ackc10 = 0;
            int err_num = 0;

            int ei = req_cj.decode(ref smsg);
            OutLog("  S14F9 decode() ei=" + ei);
            if (ei == 0)
            {
                // The set() result is only logged; it does not change the ack.
                ei = req_cj.@set();
                OutLog("  S14F9 req_class.set() = " + ei);

                ackc10 = formAckSet.get_ack_data(16);

                // A nonzero ack adds five errors with codes 1, 4, 7, 10 and 13.
                if (ackc10 != 0) { err_num = 5; }
                rsp.init_set(req_cj, ackc10);
                for (int i = 0; i < err_num; i++)
                {
                    rsp.add_error(i * 3 + 1, "errtext-" + i);
                }
            }
            else
            {
                // With err_num still 0, a decode error yields ack 5 and no error entries.
                OutLog("  !! S14F9 decode error");
                ackc10 = 5;
                rsp.init_set(req_cj, ackc10);
                for (int i = 0; i < err_num; i++)
                {
                    rsp.add_error(i * 3 + 1, "errtext-" + i);
                }
            }

            reply.response(trid, ref rsp);

            if (ackc10 == 0)
            {
                if (DshWpInfo.wp_proc != null)
                {
                    // If a workflow process exists but is in any other state, nothing further
                    // happens.
                    int val = DshWpInfo.get_proc_state();
                    if (val == DshWpInfo.SOPE_WAIT_FOR_CJ)
                    {
                        ObdeLia.DshSV sv = new ObdeLia.DshSV(eqid, 8229u);
                        ei = sv.set_value(req_cj.cjid);
                        DshWpInfo.v_cjid = req_cj.cjid;
                        DshWpInfo.set_cjid(req_cj.cjid);
                        DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S14F9, 0, 0, IntPtr.Zero, IntPtr.Zero);
                    }
                }
                else
                {
                    disp_cj_info.disp_DshCj(eqid, ref req_cj);
                }
            }

            req_cj.Dispose();
            rsp.Dispose();
            reply.Dispose();
        }

    }

}
