/*
 * Serves an S7F5 process program request. It decodes the wanted ppid, loads that program, and
 * replies S7F6 with the ppid and body.
 */
namespace PrinoRix
{
    //
    // S7F5 : process program request
    //
    internal class s7f5_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //
        public static void s7f5(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog(" S7F5 : Process Program Rcvd ");
            ObdeLia.ProcessProgram pp = new ObdeLia.ProcessProgram();
            int ei = pp.decode_S7F5(ref smsg);
            if (ei == 0)
            {
                OutLog("----- S7F5 Information -----");
                OutLog("    ppid   = " + pp.ppid);
                pp.get(pp.ppid);
            }
            else
            {
                OutLog("  decode_S7F5() error");
            }
            //
            ObdeLia.PrilavelS7F6Response rsp = new ObdeLia.PrilavelS7F6Response(eqid);
            // The reply goes out even after a decode error, carrying whatever ppid and ppbody the
            // object holds at that point.
            rsp.response(trid, pp.ppid, pp.ppbody);
            pp.Dispose();
        }
    }
}
