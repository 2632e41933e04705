/*
 * Handles an S16F27 control-job command request by decoding and logging the command, then replying
 * with S16F28. The ack comes from a configured setting. An ack of 0 attaches one error with code
 * 1. A decode failure replies with ack 0 and error code 5.
 */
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
            int ack = 0;
            int ei = data.decode(ref smsg);
            if (ei == 0)
            {
                disp_cj_info.disp_DshCjCmd(ref data);
                // The setting at index 0x19 decides the reply. Only the value 0 attaches an error;
                // any other value is sent with no error list.
                ack = formAckSet.get_ack_data(0x19);
                if (ack == 0)
                {
                    sdata = new ObdeLia.DshS16F27Rsp(ack, 1, "errtext");
                }
                else
                {
                    sdata = new ObdeLia.DshS16F27Rsp(ack);
                }
            }
            else
            {
                OutLog("  !! S16F27 decode error");
                ack = 0;
                sdata = new ObdeLia.DshS16F27Rsp(ack, 5, "decode error");
            }
            ObdeLia.PrilavelS16F28Response response = new ObdeLia.PrilavelS16F28Response(eqid);
            response.response(trid, ref sdata);
            data.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
