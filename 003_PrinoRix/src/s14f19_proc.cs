/*
 * Holds the S14F19 handler that the poll dispatcher calls, plus helpers; every method body is
 * empty, so an S14F19 message is neither decoded nor answered here.
 */
using System;

namespace PrinoRix
{
    class s14f19_proc
    {
        public static int SV_OPT = 1;

        public static int s14f19_flag = 0;

        private static void OutLog(string str) { DshLog.log(str + "\n"); }

        public static void s14f19(int eqid, UInt32 trid, ref ObdeLia.DshMessage smsg)
        {
        }

        public static void s14f19_GEN(int eqid, UInt32 trid, ref ObdeLia.DshMessage smsg)
        {
        }

        private static void disp_s14f19_GEN(ref ObdeLia.TS14F19_INFO info)
        {
        }

        private static void disp_s14f19_para(int i, ref ObdeLia.TGSV_PARA pinfo)
        {
        }

    }

}
