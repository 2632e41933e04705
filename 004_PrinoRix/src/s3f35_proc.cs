/*
 * Handles an S3F35 reticle transfer job request by calling the message library directly. It
 * decodes into a TS3F35_INFO, sets rpmack to 0 on success or 1 on failure, then encodes and sends
 * S3F36. The reply is built by hand in a local buffer, and the method waits on wait_rsp_sent for
 * this transaction before returning.
 */
namespace PrinoRix
{
    internal class s3f35_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s3f35(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S3F35 : Reticle Transfer Job Request");
            ObdeLia.TS3F36_ERR_INFO ts3f36_err_info = new ObdeLia.TS3F36_ERR_INFO();
            ObdeLia.TS3F35_INFO info = new ObdeLia.TS3F35_INFO();
            int num = ObdeLia.dsh_lib.DshDecodeS3F35(ref smsg, ref info);
            if (num == 0)
            {
                disp_s3f35_info(ref info);
                ts3f36_err_info.rpmack = 0;
            }
            else
            {
                ts3f36_err_info.rpmack = 1;
            }

            // The same 1034-byte buffer goes to both the setup call and the build call, so the
            // reply is encoded into this array.
            byte[] buff = new byte[1034];
            ObdeLia.DshMessage rmsg = new ObdeLia.DshMessage();
            ObdeLia.dsh_lib.DshSetupMsgForSend(ref rmsg, 3, 36, 0, buff, buff.Length);
            ObdeLia.dsh_lib.DshMakeS3F35Response(ref ts3f36_err_info, ref rmsg, buff, buff.Length);
            ObdeLia.dsh_lib.DshResponseSxFy(eqid, trid, ref rmsg, ObdeLia.callback_def.cback_rsp);
            ObdeLia.DshEngine.wait_rsp_sent(trid);
        }

        public static void disp_s3f35_info(ref ObdeLia.TS3F35_INFO info)
        {
            disp_s3f35.disp_TS3F35_INFO(ref info);
        }
    }
}
