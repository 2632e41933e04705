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
        public static void s7f27(int eqid, uint trid, ref ObdeLia.DSHMSG smsg)
        {
            OutLog(" S7F27 : Process Program Send ");
            ObdeLia.DshPVSList pvs = new ObdeLia.DshPVSList();
            int ei = pvs.decode(ref smsg);
            if (ei == 0)
            {
                OutLog("  pvs_class.set() ei=" + ei.ToString());
                disp_pp_info.disp_DshPVSList(ref pvs);
            }
            //
            ObdeLia.DshS7F28Response rsp = new ObdeLia.DshS7F28Response(eqid);
            // S7F28 is sent whether or not decoding succeeded, and no ack value is passed here.
            rsp.response(trid);
            // Both objects are disposed only after the reply is sent.
            pvs.Dispose();
            rsp.Dispose();
        }
    }
}
