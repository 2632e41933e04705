/*
 * Receives an S7F27 process program verification list and logs and displays it when decoding
 * succeeds. It always answers S7F28 with only the transaction ID.
 */
namespace PrinoRix
{
    //
    // S7F27 : process program verification send
    //
    internal class s7f27_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        //
        public static void s7f27(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog(" S7F27 : Process Program Send ");
            ObdeLia.PrilavelPVSList pvs = new ObdeLia.PrilavelPVSList();
            int ei = pvs.decode(ref smsg);
            if (ei == 0)
            {
                OutLog("  pvs_class.set() ei=" + ei.ToString());
                disp_pp_info.disp_DshPVSList(ref pvs);
            }
            //
            ObdeLia.Stream7Function28Response rsp = new ObdeLia.Stream7Function28Response(eqid);
            // A decode failure only skips the display; the reply goes out either way, and both
            // objects are disposed after it.
            rsp.response(trid);
            pvs.Dispose();
            rsp.Dispose();
        }
    }
}
