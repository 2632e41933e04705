namespace PrinoRix
{
    internal class s16f27_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s16f27(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S16F27 : Control Command Request");
            ObdeLia.PrilavelCjCmd data = new ObdeLia.PrilavelCjCmd();
            ObdeLia.DshS16F27Rsp sdata;
            int num = 0;
            int num2 = data.decode(ref smsg);
            if (num2 == 0)
            {
                disp_cj_info.disp_DshCjCmd(ref data);
                num = formAckSet.get_ack_data(0x19);
                if (num == 0)
                {
                    sdata = new ObdeLia.DshS16F27Rsp(num, 1, "errtext");
                }
                else
                {
                    sdata = new ObdeLia.DshS16F27Rsp(num);
                }
            }
            else
            {
                OutLog("  !! S16F27 decode error");
                num = 0;
                sdata = new ObdeLia.DshS16F27Rsp(num, 5, "decode error");
            }
            ObdeLia.PrilavelS16F28Response response = new ObdeLia.PrilavelS16F28Response(eqid);
            response.response(trid, ref sdata);
            data.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
