/*
 * Handles an S7F3 process program send. It decodes, stores and displays the program, then replies
 * S7F4 with the formAckSet entry 12 code on success, or 1 if decoding fails.
 */
namespace PrinoRix
{
    //
    // S7F3 : process program send
    //
    internal class s7f3_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //
        public static void s7f3(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog(" S7F3 : Process Program Rcvd");
            ObdeLia.ProcessProgram pp = new ObdeLia.ProcessProgram(eqid);
            int ack = 0;
            int ei = pp.decode(ref smsg);
            if (ei == 0)
            {
                // The return value of set() is written to the log only; it never changes ack.
                ei = pp.set();
                OutLog("  pp_class.set() ei=" + ei.ToString());
                disp_pp_info.disp_DshPP(ref pp);
                ack = formAckSet.get_ack_data(12);
            }
            else
            {
                ack = 1;
            }
            //
            ObdeLia.PrilavelS7F4Response rsp = new ObdeLia.PrilavelS7F4Response(eqid);
            rsp.response(trid, ack);
            // Both objects are disposed only after the reply has been sent.
            pp.Dispose();
            rsp.Dispose();
        }
    }
}
