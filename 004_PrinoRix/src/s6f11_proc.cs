/*
 * Handles S6F11 event reports by decoding the event and logging it, either in full or by id and
 * name depending on the form's display mode. It then replies with S6F12 and passes the event to
 * CE_proc. Event id 2 also triggers an S2F31 send before the reply. A nonzero CE_proc result is
 * posted to the workflow as the message attribute.
 */
namespace PrinoRix
{
    using System;

    internal class s6f11_proc
    {
        private static formMain fm;
        private static int tiack;
        /// <summary>
        /// The callback delegate is created once and kept in a static field, so the same instance
        /// stays reachable and is passed to every send.
        /// </summary>
        private static ObdeLia.PrilavelCallback.callback_s2f31 cback_s2f31 = new ObdeLia.PrilavelCallback.callback_s2f31(callback_s2f31);

        private static  void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s6f11(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            int num = 0;
            fm = formMain.fm;
            int ceack = 0;
            int cp_ack = 0;
            ObdeLia.PrilavelS6F12Response response = new ObdeLia.PrilavelS6F12Response(eqid);
            ObdeLia.PrilavelCeContent data = new ObdeLia.PrilavelCeContent(eqid);
            num = data.decode(ref smsg);
            if (num == 0)
            {
                if (formMain.fm.get_ce_disp_mode() == 1)
                {
                    disp_ce_info.disp_DshCeContent(eqid, ref data);
                }
                else
                {
                    ObdeLia.DshCE dshce = new ObdeLia.DshCE(eqid, data.ceid);
                    OutLog("S6F11 received ceid=" + data.ceid.ToString() + " name = " + dshce.name);
                    dshce.Dispose();
                }
            }
            else
            {
                OutLog("  !! S6F11 decode error");
                ceack = 1;
            }
            // ceid is checked even when decoding failed; in that case it holds whatever the failed
            // decode left.
            if (data.ceid == 2)
            {
                send_s2f31(eqid);
            }
            num = response.response(trid, ceack);
            cp_ack = CE_proc.S6F11_Process(eqid, ref data);
            if (cp_ack != 0)
            {
                DshWpInfo.send_wp_msg(cp_ack, DshWpInfo.REQ_MSG_S6F11, 0, 0, IntPtr.Zero, IntPtr.Zero);
            }
            data.Dispose();
            response.Dispose();
        }

        private static void send_s2f31(int eqid)
        {
            DateTime now = DateTime.Now;
            // This gives hundredths of a second as two digits, so 789 ms gives "78". Those digits
            // sit in the format string as literals, so the result is the 14 date-time digits
            // followed by "78".
            string str = (now.Millisecond / 10).ToString("d2");
            string dt = now.ToString("yyyyMMddHHmmss" + str);
           ObdeLia.PrilavelS2F31Send send = new ObdeLia.PrilavelS2F31Send(eqid, dt);
            send.send_s2f31(ref tiack, cback_s2f31, 231);
        }

        private static int callback_s2f31(int eqid, int end_status, ref int tiack, uint upara)
        {
            int num = tiack;
            DshLog.log("  ! GemSendS2F31Callback() end_status = " + end_status.ToString() + "\r\n");
            DshLog.log("    tiack = " + num.ToString() + "\r\n");
            return 0;
        }
    }
}
