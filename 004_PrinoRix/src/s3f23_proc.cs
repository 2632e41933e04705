/*
 * Handles an S3F23 port group action by decoding and logging the action, then replying with S3F24
 * using the ack from setting index 8. A nonzero ack attaches one error with code 3 and the text
 * "ErrText-0". A decode failure replies with ack 5 and one code-3 "DecodeError" entry.
 */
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
            int err_count = 0;
            ObdeLia.PrilavelPortActionRsp sdata;
            ObdeLia.DshPortGroupAction info = new ObdeLia.DshPortGroupAction();
            int ei = info.decode(ref smsg);
            if (ei == 0)
            {
                disp_port.disp_DshPortGroupAction(ref info);
                ack = formAckSet.get_ack_data(8);
                if (ack != 0)
                {
                    err_count = 1;
                }
                sdata = new ObdeLia.PrilavelPortActionRsp(ack);
                int i = 0;
                // err_count is 0 or 1, so this loop runs once or not at all. Codes start at 3 (i +
                // 3).
                while (i < err_count)
                {
                    sdata.add_error(i + 3, "ErrText-" + i.ToString());
                    i++;
                }
            }
            else
            {
                OutLog("  !! S3F23 decode error");
                // Decode failures here use ack 5, not the ack 1 that several other handlers send.
                ack = 5;
                err_count = 1;
                sdata = new ObdeLia.PrilavelPortActionRsp(ack);
                int i = 0;
                while (i < err_count)
                {
                    sdata.add_error(i + 3, "DecodeError");
                    i++;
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
