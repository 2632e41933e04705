/*
 * Handles S6F1 trace data by decoding the report, showing it through the trace display, and
 * replying with S6F2. The ack is 0, or 1 when decoding failed.
 */
namespace PrinoRix
{
    internal class s6f1_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s6f1(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S6F1 : Trace Data");
            ObdeLia.DshTraceData data = new ObdeLia.DshTraceData(eqid);
            int ack = 0;
            int ei = data.decode(ref smsg);
            if (ei == 0)
            {
                // On success the ack is fixed at 0 rather than read from a setting, as many
                // handlers here do.
                disp_trace_info.disp_DshTraceData(eqid, ref data);
                ack = 0;
            }
            else
            {
                OutLog("  !! S6F1 decode error");
                ack = 1;
            }
            OutLog("  S6F2 ackc6 = " + ack.ToString());
            ObdeLia.PrilavelS6F2Response response = new ObdeLia.PrilavelS6F2Response(eqid);
            response.response(trid, ack);
            data.Dispose();
            response = null;
        }
    }
}
