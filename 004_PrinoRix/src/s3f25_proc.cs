/*
 * Handles an S3F25 port action the same way as the port group handler: decode, log, then reply
 * with the ack from setting index 9. A nonzero ack adds one code-3 "ErrText-0" error. A decode
 * failure replies with ack 5 and one code-3 "DecodeError" entry. The reply goes out through
 * PortActionResponder rather than a per-message response class.
 */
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
            int err_count = 0;
            ObdeLia.PrilavelPortActionRsp sdata;
            ObdeLia.DshPortAction info = new ObdeLia.DshPortAction();
            int ei = info.decode(ref smsg);
            if (ei == 0)
            {
                disp_port.disp_DshPortAction(ref info);
                ack = formAckSet.get_ack_data(9);
                if (ack != 0)
                {
                    err_count = 1;
                }
                sdata = new ObdeLia.PrilavelPortActionRsp(ack);
                int i = 0;
                while (i < err_count)
                {
                    sdata.add_error(i + 3, "ErrText-" + i.ToString());
                    i++;
                }
            }
            else
            {
                OutLog("  !! S3F25 decode error");
                // err_count is fixed at 1 and codes are i + 3, so the only code sent on this path
                // is 3.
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
            ObdeLia.PortActionResponder response = new ObdeLia.PortActionResponder(eqid);
            response.response(trid, ref sdata);
            info.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
