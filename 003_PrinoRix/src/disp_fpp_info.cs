/*
 * Logs a PrilavelFPP: its identity fields and state, then each ccode with its parameters. Both the
 * ccodes and the parameters are formatted through DshLib from their pointer, format and size.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_fpp_info
    {
        /// <summary>
        /// Unlike the other display classes, this one sends its output to formMain.fm.OutLog rather
        /// than DshLog.log.
        /// </summary>
        static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        static public void disp_DshFPP(PrilavelFPP info)
        {
            OutLog("----- Class DshFPP - FPP_info() -----");
            OutLog("    id         = " + info.fppid);
            OutLog("    name       = " + info.name);
            OutLog("    mdln       = " + info.mdln);
            OutLog("    softrev    = " + info.softrev);
            OutLog("    state      = " + info.state.ToString());
            OutLog("    ccode_count= " + info.ccode_count.ToString());
            // ccode_count and each para_count bound these loops, so neither may be larger than its
            // array.
            for (int i = 0; i < info.ccode_count; i++)
            {
                OutLog("     " + i.ToString() + ". ccode  = " + DshLib.DshPtrToFmtDataString(
                        info.ccode_list[i].ccode, info.ccode_list[i].ccode_format, info.ccode_list[i].ccode_size));
                OutLog("      para_count = " + info.ccode_list[i].para_count.ToString());
                for (int j = 0; j < info.ccode_list[i].para_count; j++)
                {
                    OutLog("        " + j.ToString() + ". ppara = " + DshLib.DshPtrToFmtDataString(
                        info.ccode_list[i].para_list[j].value, info.ccode_list[i].para_list[j].format, info.ccode_list[i].para_list[j].size));
                }
            }
            OutLog("");
        }
    }
}
