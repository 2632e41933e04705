namespace PrinoRix
{
    using System;

    internal class s3f23_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s3f23(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog(" S3F23 : Port Group Action  Received");
            int ack = 0;
            int num2 = 0;
            ObdeLia.PrilavelPortActionRsp sdata;
            ObdeLia.DshPortGroupAction info = new ObdeLia.DshPortGroupAction();
            int num3 = info.decode(ref smsg);
            if (num3 == 0)
            {
                disp_port.disp_DshPortGroupAction(ref info);
                ack = formAckSet.get_ack_data(8);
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
                OutLog("  !! S3F23 decode error");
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
            ObdeLia.PrilavelS3F24Response response = new ObdeLia.PrilavelS3F24Response(eqid);
            response.response(trid, ref sdata);
            info.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
