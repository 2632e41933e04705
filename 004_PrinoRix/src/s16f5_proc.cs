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
            int num = 0;
            int num2 = 0;
            int num3 = cmdinfo.decode(ref smsg);
            if (num3 == 0)
            {
                disp_prj_info.disp_DshPrjCmd(ref cmdinfo);
                num = formAckSet.get_ack_data(0x16);
                if (num == 0)
                {
                    num2 = 2;
                }
                sdata = new ObdeLia.DshS16Rsp(cmdinfo.prjid, num);
                int index = 0;
                while (index < num2)
                {
                    sdata.add_error(index + 1, "err_text-" + index.ToString());
                    index++;
                }
            }
            else
            {
                OutLog("  !! S16F5 decode error");
                num = 0;
                num2 = 1;
                sdata = new ObdeLia.DshS16Rsp(cmdinfo.prjid, num);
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
