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
            int num = 0;
            int num2 = data.decode(ref smsg);
            if (num2 == 0)
            {
                disp_trace_info.disp_DshTraceData(eqid, ref data);
                num = 0;
            }
            else
            {
                OutLog("  !! S6F1 decode error");
                num = 1;
            }
            OutLog("  S6F2 ackc6 = " + num.ToString());
            ObdeLia.PrilavelS6F2Response response = new ObdeLia.PrilavelS6F2Response(eqid);
            response.response(trid, num);
            data.Dispose();
            response = null;
        }
    }
}
