/*
 * Writes one FPP info record to the main form's log as indented text: first the header fields,
 * then each ccode with its parameters nested beneath it. Each line goes through OutLog, which adds
 * a newline before handing the text to formMain.fm.OutLog.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_fpp_info
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        public static void disp_DshFPP(ref PrilavelFPP info)
        {
            OutLog("----- Class DshFPP - FPP_info() -----");
            OutLog("    id         = " + info.fppid);
            OutLog("    name       = " + info.name);
            OutLog("    mdln       = " + info.mdln);
            OutLog("    softrev    = " + info.softrev);
            OutLog("    state      = " + info.state.ToString());
            OutLog("    ccode_count= " + info.ccode_count.ToString());
            // The loop is bounded by ccode_count, not the array length, so ccode_list must hold at
            // least that many entries; in the same way, para_count bounds each para_list.
            for (int i = 0; i < info.ccode_count; i++)
            {
                OutLog("     " + i.ToString() + ". ccode  = " + DshLib.DshPtrToFmtDataString(info.ccode_list[i].ccode, info.ccode_list[i].ccode_format, info.ccode_list[i].ccode_size));
                OutLog("      para_count = " + info.ccode_list[i].para_count.ToString());
                for (int j = 0; j < info.ccode_list[i].para_count; j++)
                {
                    OutLog("        " + j.ToString() + ". ppara = " + DshLib.DshPtrToFmtDataString(info.ccode_list[i].para_list[j].value, info.ccode_list[i].para_list[j].format, info.ccode_list[i].para_list[j].size));
                }
            }
            OutLog("");
        }
    }
}
