/*
 * Handles an S2F41 remote command by decoding and logging it, then replying with S2F42. The ack
 * comes from setting index 3. A nonzero ack adds three parameter acknowledgements. A decode
 * failure replies with ack 1 and no entries.
 */
namespace PrinoRix
{
    internal class s2f41_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s2f41(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog(" S2F41 : Remote Host Command Received");
            int ack = 0;
            int ack_count = 0;
            ObdeLia.PrilavelRCmd cmdinfo = new ObdeLia.PrilavelRCmd();
            int ei = cmdinfo.decode(ref smsg);
            if (ei >= 0)
            {
                disp_rc_info.disp_DshRCmd(ref cmdinfo);
                ack = formAckSet.get_ack_data(3);
                if (ack != 0)
                {
                    ack_count = 3;
                }
            }
            else
            {
                OutLog("  !! S2F41 decode error");
                ack = 1;
            }
            ObdeLia.PrilavelRCmdRsp sdata = new ObdeLia.PrilavelRCmdRsp(ack);
            int i = 0;
            // Each entry names the command's i-th parameter, or "?????" when the command has fewer
            // parameters, and uses codes 1, 2 and 3. For example, a command with the single
            // parameter PORT gives PORT/1, ?????/2, ?????/3.
            while (i < ack_count)
            {
                string cp_name = "?????";
                OutLog(" s2f41 count=" + cmdinfo.count.ToString());
                if (cmdinfo.count > i)
                {
                    cp_name = cmdinfo.list[i].name;
                }
                sdata.add_ack(cp_name, i + 1);
                i++;
            }
            ObdeLia.PrilavelS2F42Response response = new ObdeLia.PrilavelS2F42Response(eqid);
            response.response(trid, ref sdata);
            cmdinfo.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
