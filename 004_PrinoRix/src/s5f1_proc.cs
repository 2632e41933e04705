/*
 * Handles an S5F1 alarm report. A decoded alarm is logged, and its text is shown in the monitor
 * form's alarm box when that form exists. S5F2 is sent with ack 0, or 1 if decoding failed.
 */
namespace PrinoRix
{
    internal class s5f1_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s5f1(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S5F1 : Alarm Report");
            int ack = 0;
            ObdeLia.DshAlarm info = new ObdeLia.DshAlarm(eqid);
            int ei = info.decode(ref smsg);
            if (ei == 0)
            {
                disp_alarm.disp_S5F1(ref info);
                if (formMain.f_monitor != null)
                {
                    // Only the alarm text is shown, and each new report replaces the previous
                    // text.
                    formMain.f_monitor.txtAlarm.Text = info.altx;
                }
            }
            else
            {
                OutLog("  !! s5f1 decode error");
                ack = 1;
            }
            ObdeLia.PrilavelS5F2Response response = new ObdeLia.PrilavelS5F2Response(eqid);
            response.response(trid, ack);
            info.Dispose();
            response.Dispose();
        }
    }
}
