/*
 * Handles an incoming S7F23 formatted process program. It decodes the program, stores and displays
 * it, and replies with an acknowledge code: the code from formAckSet entry 13 on success, or 1 if
 * decoding fails.
 */
namespace PrinoRix
{
    //
    // S7F23 : formatted process program send
    //
    internal class s7f23_proc
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        //
        public static void s7f23(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog(" S7F23 : Formatted Process Program Rcvd ");
            ObdeLia.PrilavelFPP fpp = new ObdeLia.PrilavelFPP(eqid);
            int ack = 0;
            int ei = fpp.decode(ref smsg);
            if (ei == 0)
            {
                // The result of set() is only logged; the reply code does not depend on it.
                ei = fpp.set();
                OutLog("  fpp_class.set() ei=" + ei.ToString());
                disp_fpp_info.disp_DshFPP(ref fpp);
                ack = formAckSet.get_ack_data(13);
            }
            else
            {
                ack = 1;
            }
            //
            ObdeLia.FormattedProgramAckResponse rsp = new ObdeLia.FormattedProgramAckResponse(eqid);
            rsp.response(trid, ack);
        }
    }
}
