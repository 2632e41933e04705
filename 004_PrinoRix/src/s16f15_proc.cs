/*
 * Handles an S16F15 multi-job create request by decoding the job list, logging each job and
 * answering with S16F16. The ack comes from a configured setting. The reply carries every received
 * job id joined end to end. When the ack is 0 it also carries five generated errors. After the
 * reply, an accepted request (ack 1) can move the shared DshWpInfo process state from waiting for
 * a job to job ready, publish the first job id and post a follow-up S16F11 request.
 */
namespace PrinoRix
{
    using System;

    internal class s16f15_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s16f15(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S16F15 : Multi PRJob Create");
            ObdeLia.DshMultiPrj prj = new ObdeLia.DshMultiPrj(eqid);
            ObdeLia.DshS16MultiPrjRsp sdata = null;
            int err_count = 0;
            int ack = 0;
            int ei = prj.decode(ref smsg);
            if (ei == 0)
            {
                OutLog("---- S16F15 - prj count = " + prj.count.ToString() + "----");
                if (prj.count > 0)
                {
                    int i = 0;
                    while (i < prj.count)
                    {
                        disp_prj_info.disp_DshPrj(ref prj.list[i]);
                        i++;
                    }
                }
                // The reply status comes from the setting at index 0x17, not from the decoded
                // jobs. A value of 0 makes the loop below add errors with codes 3 through 7 (k +
                // 3).
                ack = formAckSet.get_ack_data(0x17);
                if (ack == 0)
                {
                    err_count = 5;
                }
                sdata = new ObdeLia.DshS16MultiPrjRsp(ack);
                int j = 0;
                while (j < prj.count)
                {
                    // Ids are concatenated with no separator, so jobs "J1" and "J2" give "J1J2".
                    sdata.prjid = sdata.prjid + prj.list[j].prjid;
                    j++;
                }
                int k = 0;
                while (k < err_count)
                {
                    sdata.add_error(k + 3, "errtext-" + k.ToString());
                    k++;
                }
            }
            else
            {
                OutLog("  !! S16F15 decode error");
                ack = 0;
                sdata = new ObdeLia.DshS16MultiPrjRsp(ack);
                sdata.prjid += "    ";
                sdata.add_error(5, "Decode Error");
            }
            ObdeLia.PrilavelS16F16Response response = new ObdeLia.PrilavelS16F16Response(eqid);
            response.response(trid, ref sdata);
            // This runs after the reply has gone out. The count check keeps list[0] from being
            // read when no job was decoded.
            if ((ack == 1) && (DshWpInfo.wp_proc != null))
            {
                if (DshWpInfo.get_proc_state() == DshWpInfo.SOPE_WAIT_FOR_PRJ && prj.count > 0)
                {
                    ObdeLia.DshSV sv = new ObdeLia.DshSV(eqid, 0x2023);
                    ei = sv.set_value(prj.list[0].prjid);
                    DshWpInfo.set_proc_state(DshWpInfo.SOPE_PRJ_READY);
                    DshWpInfo.v_prjid = prj.list[0].prjid;
                    DshWpInfo.set_prjid(prj.list[0].prjid);
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S16F11, 0, 0, IntPtr.Zero, IntPtr.Zero);
                }
            }
            prj.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
