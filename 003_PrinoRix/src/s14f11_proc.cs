/*
 * Handles S14F11 for a control job: decodes it, deletes the named job, and replies S14F12 with an
 * ack taken from formAckSet slot 16. A nonzero ack makes the reply carry five sample errors. After
 * a zero ack, it notifies the workflow process if that process is waiting for a control job
 * deletion.
 */
using System;


namespace PrinoRix
{
    class s14f11_proc
    {
        private static void OutLog(string str) { DshLog.log(str + "\n"); }

        public static void s14f11(int eqid, UInt32 trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S14F11 : Delete Object Request(Cj)");

            ObdeLia.ControlJob req_cj  = new ObdeLia.ControlJob(eqid);
            ObdeLia.ControlJobResponse rsp = new ObdeLia.ControlJobResponse();
            ObdeLia.DshS14F12Response reply = new ObdeLia.DshS14F12Response(eqid);

            int ackc10 = 0;
            int err_num = 0;

            req_cj  = new ObdeLia.ControlJob(eqid);
            int ei = req_cj.decode(ref smsg);
            if (ei == 0)
            {
                // The delete result is not checked; the ack depends only on get_ack_data(16).
                req_cj.delete(req_cj.cjid);
                ackc10 = formAckSet.get_ack_data(16);

                if (ackc10 != 0) { err_num = 5; }
                rsp.init_set(req_cj, ackc10);
                // Error codes come out as 1, 4, 7, 10 and 13, with texts errtext-0 to errtext-4.
                for (int i = 0; i < err_num; i++)
                {
                    rsp.add_error(i * 3 + 1, "errtext-" + i);
                }
            }
            else
            {
                OutLog("  !! S14F11 decode error");
                // err_num is still 0 here, so a decode failure returns ack 5 with no error
                // entries.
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
                    int val = DshWpInfo.get_proc_state();
                    if (val == DshWpInfo.SOPE_WAIT_FOR_CJ_DELETE)
                    {
                        DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S14F11, 0, 0, IntPtr.Zero, IntPtr.Zero);
                    }
                }

            }

            req_cj.Dispose();
            rsp.Dispose();
            reply.Dispose();
        }

    }

}
