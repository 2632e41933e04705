/*
 * Handles an S3F27 port access change by decoding and logging the request, then replying with the
 * ack from setting index 10. On ack 0, the monitor form is told the requested access mode. A
 * nonzero ack adds one error tied to the first requested port. A decode failure replies with ack 5
 * and one error for port 0.
 */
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
            int err_count = 0;
            ObdeLia.DshPortAccessRsp sdata;
            ObdeLia.PrilavelPortAccess info = new ObdeLia.PrilavelPortAccess();
            int ei = info.decode(ref smsg);
            if (ei == 0)
            {
                disp_port.disp_DshPortAccess(ref info);
                ack = formAckSet.get_ack_data(10);
                if (ack != 0)
                {
                    err_count = 1;
                }
                if (ack == 0)
                {
                    if (formMain.f_monitor != null)
                    {
                        // Win32 SendMessage is synchronous, so the monitor window handles message
                        // 0xbc6, with info.mode as wParam, before the reply is built.
                        WinAPI.SendMessage(formMain.f_monitor.Handle, 0xbc6, info.mode, 0);
                    }
                }
                // The error count is passed to the constructor before any errors are added.
                sdata = new ObdeLia.DshPortAccessRsp(ack, err_count);
                int i = 0;
                while (i < err_count)
                {
                    int port = 0;
                    // Falls back to port 0 when the request listed fewer ports than errors, for
                    // example an empty port list.
                    if (i < info.count)
                    {
                        port = info.port_list[i];
                    }
                    sdata.add_error(port, i + 3, "ErrText-" + i.ToString());
                    i++;
                }
            }
            else
            {
                ack = 5;
                err_count = 1;
                sdata = new ObdeLia.DshPortAccessRsp(ack, err_count);
                int i = 0;
                while (i < err_count)
                {
                    sdata.add_error(0, i + 3, "DecodeError");
                    i++;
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
