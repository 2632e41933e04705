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
            int num2 = 0;
            ObdeLia.PrilavelRCmd cmdinfo = new ObdeLia.PrilavelRCmd();
            int num3 = cmdinfo.decode(ref smsg);
            if (num3 >= 0)
            {
                disp_rc_info.disp_DshRCmd(ref cmdinfo);
                ack = formAckSet.get_ack_data(3);
                if (ack != 0)
                {
                    num2 = 3;
                }
            }
            else
            {
                OutLog("  !! S2F41 decode error");
                ack = 1;
            }
            ObdeLia.PrilavelRCmdRsp response = new ObdeLia.PrilavelRCmdRsp(ack);
            int index = 0;
            while (index < num2)
            {
                string str = "?????";
                OutLog(" s2f41 count=" + cmdinfo.count.ToString());
                if (cmdinfo.count > index)
                {
                    str = cmdinfo.list[index].name;
                }
                response.add_ack(str, index + 1);
                index++;
            }
            ObdeLia.PrilavelS2F42Response response2 = new ObdeLia.PrilavelS2F42Response(eqid);
            response2.response(trid, ref response);
            cmdinfo.Dispose();
            response.Dispose();
            response2.Dispose();
        }
    }
}
