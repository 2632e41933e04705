/*
 * Handles S15F13: decodes a recipe, stores it with set(), shows it, and replies S15F14 with an ack
 * from formAckSet slot 20. After a zero ack, a workflow process waiting for a recipe receives the
 * rcpid through SV 8226, DshWpInfo and REQ_MSG_S15F13.
 */
using System;

namespace PrinoRix
{
    class s15f13_proc
    {
        private static void OutLog(string str) { DshLog.log(str + "\n"); }

        public static void s15f13(int eqid, UInt32 trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S15F13 : Create / Update Recipe Request");

            int ackc10 = 0;
            int err_num = 0;

            ObdeLia.RecipeResponse rsp;
            ObdeLia.DshRecipe rdat = new ObdeLia.DshRecipe(eqid);
            int ei = rdat.decode(ref smsg);
            if (ei == 0)
            {
                // The return value of set() is ignored, so the ack does not reflect whether
                // storing worked.
                rdat.set();
                disp_rcp_info.disp_DshRecipe(ref rdat);

                ackc10 = formAckSet.get_ack_data(20);

                // A nonzero ack adds three errors with codes 2, 3 and 4.
                if (ackc10 != 0) { err_num = 3; }
                rsp = new ObdeLia.RecipeResponse(ackc10);
                for (int i = 0; i < err_num; i++)
                {
                    rsp.add_error(i + 2, "err_text-" + i);
                }
            }
            else
            {
                // A decode failure sends ack 5 with one error, code 2 and text err_text-0; the
                // workflow step is skipped because the ack is not zero.
                ackc10 = 5;
                err_num = 1;
                rsp = new ObdeLia.RecipeResponse(ackc10);
                for (int i = 0; i < err_num; i++)
                {
                    rsp.add_error(i + 2, "err_text-" + i);
                }
            }


            ObdeLia.PrilavelS15F14Response reply = new ObdeLia.PrilavelS15F14Response(eqid);
            reply.response(trid, ref rsp);

            if (ackc10 == 0)
            {
                if (DshWpInfo.wp_proc != null)
                {
                    int val = DshWpInfo.get_proc_state();
                    if (val == DshWpInfo.SOPE_WAIT_FOR_RCP)
                    {
                        ObdeLia.DshSV sv = new ObdeLia.DshSV(eqid, 8226u);
                        ei = sv.set_value(rdat.rcpid);
                        DshWpInfo.v_rcpid = rdat.rcpid;
                        DshWpInfo.set_rcpid(rdat.rcpid);
                        DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S15F13, 0, 0, IntPtr.Zero, IntPtr.Zero);
                    }
                }
            }

            rdat.Dispose();
            rsp.Dispose();
            reply.Dispose();
        }

    }
}
