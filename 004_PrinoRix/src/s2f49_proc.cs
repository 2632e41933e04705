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
            int num = 0;
            int num2 = 0;
            int num3 = data.decode(ref smsg);
            if (num3 == 0)
            {
                disp_erc_info.disp_DshERCmd(ref data);
                num = formAckSet.get_ack_data(6);
                if (num != 0)
                {
                    num2 = data.count;
                }
                sdata = new ObdeLia.PrilavelRCmdRsp(num);
                if (num2 > 0)
                {
                    int index = 0;
                    while (index < num2)
                    {
                        string str = "?????";
                        if (data.list[index].count == 1)
                        {
                            if (data.count > index)
                            {
                                str = data.list[index].para_list[0].name;
                            }
                            sdata.add_ack(str, index + 2);
                        }
                        else
                        {
                            if (data.count > index)
                            {
                                str = data.list[index].cp_name;
                            }
                            sdata.add_ack(str, index + 2);
                        }
                        index++;
                    }
                }
            }
            else
            {
                OutLog("  !! S2F49 decode error");
                num = 5;
                sdata = new ObdeLia.PrilavelRCmdRsp(num);
            }
            ObdeLia.PrilavelS2F50Response response = new ObdeLia.PrilavelS2F50Response(eqid);
            response.response(trid, ref sdata);
            data.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
