namespace PrinoRix
{
    using System;

    internal class s3f25_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s3f25(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S3F25 : Port  Action  Received");
            int ack = 0;
            int num2 = 0;
            ObdeLia.PrilavelPortActionRsp sdata;
            ObdeLia.DshPortAction info = new ObdeLia.DshPortAction();
            int num3 = info.decode(ref smsg);
            if (num3 == 0)
            {
                disp_port.disp_DshPortAction(ref info);
                ack = formAckSet.get_ack_data(9);
                if (ack != 0)
                {
                    num2 = 1;
                }
                sdata = new ObdeLia.PrilavelPortActionRsp(ack);
                int index = 0;
                while (index < num2)
                {
                    sdata.add_error(index + 3, "ErrText-" + index.ToString());
                    index++;
                }
            }
            else
            {
                OutLog("  !! S3F25 decode error");
                ack = 5;
                num2 = 1;
                sdata = new ObdeLia.PrilavelPortActionRsp(ack);
                int num6 = 0;
                while (num6 < num2)
                {
                    sdata.add_error(num6 + 3, "DecodeError");
                    num6++;
                }
            }
            ObdeLia.PortActionResponder response = new ObdeLia.PortActionResponder(eqid);
            response.response(trid, ref sdata);
            info.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
