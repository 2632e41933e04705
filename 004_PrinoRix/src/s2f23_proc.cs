/*
 * Handles an S2F23 trace setup. A decoded trace is stored, enabled and displayed, then S2F24 is
 * sent with the configured ack at index 2. A decode failure replies with ack 1 and leaves the
 * trace untouched.
 */
namespace PrinoRix
{
    internal class s2f23_proc
    {
        public static void s2f23(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            DshLog.log(" S2F23 : Trace Condition Received***\n");
            int ack = 0;
            ObdeLia.PrilavelTrace traceinfo = new ObdeLia.PrilavelTrace(eqid);
            int ei = traceinfo.decode(ref smsg);
            // Unlike the == 0 checks in most handlers here, any non-negative decode result counts
            // as success.
            if (ei >= 0)
            {
                traceinfo.SetTraceInfo();
                traceinfo.enable();
                disp_trace_info.disp_DshTrace(eqid, ref traceinfo);
                ack = formAckSet.get_ack_data(2);
            }
            else
            {
                ack = 1;
            }
            ObdeLia.PrilavelS2F24Response response = new ObdeLia.PrilavelS2F24Response(eqid);
            response.response(trid, ack);
            traceinfo.Dispose();
            response.Dispose();
        }
    }
}
