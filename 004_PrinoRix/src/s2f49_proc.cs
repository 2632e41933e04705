/*
 * Handles an S2F49 enhanced remote command and replies with S2F50. The ack comes from setting
 * index 6. When the ack is nonzero, one parameter acknowledgement is added per decoded command
 * entry. A decode failure replies with ack 5 and no entries.
 */
namespace PrinoRix
{
    internal class s2f49_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s2f49(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S2F49 : Enhanced Remote Command Received");
            ObdeLia.PrilavelERCmd data = new ObdeLia.PrilavelERCmd();
            ObdeLia.PrilavelRCmdRsp sdata;
            int ack = 0;
            int ack_count = 0;
            int ei = data.decode(ref smsg);
            if (ei == 0)
            {
                disp_erc_info.disp_DshERCmd(ref data);
                ack = formAckSet.get_ack_data(6);
                if (ack != 0)
                {
                    // The number of acknowledgements equals the decoded entry count. A nonzero ack
                    // with zero entries therefore sends the ack alone.
                    ack_count = data.count;
                }
                sdata = new ObdeLia.PrilavelRCmdRsp(ack);
                if (ack_count > 0)
                {
                    int i = 0;
                    while (i < ack_count)
                    {
                        string cp_name = "?????";
                        // An entry holding exactly one parameter is named by that parameter; any
                        // other count falls back to the entry's cp_name. Codes start at 2, so
                        // three entries get codes 2, 3 and 4.
                        if (data.list[i].count == 1)
                        {
                            if (data.count > i)
                            {
                                cp_name = data.list[i].para_list[0].name;
                            }
                            sdata.add_ack(cp_name, i + 2);
                        }
                        else
                        {
                            if (data.count > i)
                            {
                                cp_name = data.list[i].cp_name;
                            }
                            sdata.add_ack(cp_name, i + 2);
                        }
                        i++;
                    }
                }
            }
            else
            {
                OutLog("  !! S2F49 decode error");
                ack = 5;
                sdata = new ObdeLia.PrilavelRCmdRsp(ack);
            }
            ObdeLia.PrilavelS2F50Response response = new ObdeLia.PrilavelS2F50Response(eqid);
            response.response(trid, ref sdata);
            data.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
