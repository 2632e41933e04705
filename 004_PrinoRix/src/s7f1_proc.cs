/*
 * Handles an S7F1 process program inquiry. The decoded inquiry is logged, and S7F2 is sent with
 * ack 0, or 1 if decoding failed. No setting is consulted for the ack.
 */
namespace PrinoRix
{
    internal class s7f1_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s7f1(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            int ack = 0;
            OutLog(" S7F1 : Process Program Inquire");
            ObdeLia.DshPPI data = new ObdeLia.DshPPI();
            int ei = data.decode(ref smsg);
            if (ei == 0)
            {
                disp_pp_info.disp_DshPPI(ref data);
            }
            else
            {
                ack = 1;
            }
            ObdeLia.PrilavelS7F2Response response = new ObdeLia.PrilavelS7F2Response(eqid);
            response.response(trid, ack);
            data.Dispose();
            response.Dispose();
        }
    }
}
