/*
 * Answers an S7F25 request by decoding the requested fppid, loading that formatted program into
 * the fpp object, and replying with it. The object is disposed after the reply.
 */
namespace PrinoRix
{
    //
    // S7F25 : formatted process program request
    //
    internal class s7f25_proc
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        //
        public static void s7f25(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog(" S7F25 : Formatted Process Program Rcvd ");
            ObdeLia.PrilavelFPP fpp = new ObdeLia.PrilavelFPP();
            int ei = fpp.decode_S7F25(ref smsg);
            if (ei == 0)
            {
                OutLog("----- S7F25 Information -----");
                OutLog("    fppid   = " + fpp.fppid);
                fpp.get(fpp.fppid);
            }
            else
            {
                OutLog("  decode_S7F25() error");
            }
            //
            ObdeLia.FormattedProgramResponse rsp = new ObdeLia.FormattedProgramResponse();
            // The reply is sent even after a decode error, carrying whatever fppid the new object
            // holds.
            rsp.response(trid, fpp.fppid);
            fpp.Dispose();
        }
    }
}
