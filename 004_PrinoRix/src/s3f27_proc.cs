namespace PrinoRix
{
    internal class s3f27_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s3f27(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog(" S3F27 : Port  Access Change  Received");
            int ack = 0;
            int num2 = 0;
            ObdeLia.DshPortAccessRsp sdata;
            ObdeLia.PrilavelPortAccess info = new ObdeLia.PrilavelPortAccess();
            int num3 = info.decode(ref smsg);
            if (num3 == 0)
            {
                disp_port.disp_DshPortAccess(ref info);
                ack = formAckSet.get_ack_data(10);
                if (ack != 0)
                {
                    num2 = 1;
                }
                if (ack == 0)
                {
                    if (formMain.f_monitor != null)
                    {
                        WinAPI.SendMessage(formMain.f_monitor.Handle, 0xbc6, info.mode, 0);
                    }
                }
                sdata = new ObdeLia.DshPortAccessRsp(ack, num2);
                int index = 0;
                while (index < num2)
                {
                    int num5 = 0;
                    if (index < info.count)
                    {
                        num5 = info.port_list[index];
                    }
                    sdata.add_error(num5, index + 3, "ErrText-" + index.ToString());
                    index++;
                }
            }
            else
            {
                ack = 5;
                num2 = 1;
                sdata = new ObdeLia.DshPortAccessRsp(ack, num2);
                int num7 = 0;
                while (num7 < num2)
                {
                    sdata.add_error(0, num7 + 3, "DecodeError");
                    num7++;
                }
            }
            ObdeLia.PortAccessResponder response = new ObdeLia.PortAccessResponder(eqid);
            response.response(trid, ref sdata);
            info.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
