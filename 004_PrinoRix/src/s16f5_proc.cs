/*
 * Handles an S16F5 job command request by decoding the command, logging it and answering with
 * S16F6, which echoes the decoded job id. The ack comes from the ACK_S16F5 setting, and a value of
 * 0 attaches two errors. A decode failure sends ack 0 with a single code-5 error.
 */
namespace PrinoRix
{
    internal class s16f5_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s16f5(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S16F5 : PRJob Command Requeset");
            ObdeLia.DshPrjCmd cmdinfo = new ObdeLia.DshPrjCmd();
            ObdeLia.DshS16Rsp sdata;
            int ack = 0;
            int err_count = 0;
            int ei = cmdinfo.decode(ref smsg);
            if (ei == 0)
            {
                disp_prj_info.disp_DshPrjCmd(ref cmdinfo);
                ack = formAckSet.get_ack_data(formAckSet.ACK_S16F5);
                if (ack == 0)
                {
                    err_count = 2;
                }
                // The reply echoes cmdinfo.prjid. On the decode-failure path, that field holds
                // whatever the failed decode left in it.
                sdata = new ObdeLia.DshS16Rsp(cmdinfo.prjid, ack);
                int i = 0;
                while (i < err_count)
                {
                    // Error codes start at 1, so an ack of 0 yields codes 1 and 2 with the texts
                    // "err_text-0" and "err_text-1".
                    sdata.add_error(i + 1, "err_text-" + i.ToString());
                    i++;
                }
            }
            else
            {
                OutLog("  !! S16F5 decode error");
                ack = 0;
                err_count = 1;
                sdata = new ObdeLia.DshS16Rsp(cmdinfo.prjid, ack);
                sdata.add_error(5, "decode error");
            }
            ObdeLia.PrilavelS16F6Response response = new ObdeLia.PrilavelS16F6Response(eqid);
            response.response(trid, ref sdata);
            cmdinfo.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
