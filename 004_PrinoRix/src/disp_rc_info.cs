/*
 * Logs remote commands and their replies through DshLog.log. Each parameter value is turned into
 * text by DshLib.DshPtrToFmtDataString, and a parameter with format 0 also prints the nested
 * values held in sub_list at the same index.
 */
using ObdeLia;
namespace PrinoRix
{
    class disp_rc_info
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_DshRCmd(ref PrilavelRCmd info)
        {
            OutLog("----- DshRCmd Class Information -----");
            OutLog("    rcmd       = " + info.cmd);
            OutLog("    para count = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                OutLog("      " + i.ToString() + ". cp name = " + info.list[i].name);
                string str = DshLib.DshPtrToFmtDataString(info.list[i].value, info.list[i].format, info.list[i].size);
                OutLog("         cp val  = " + str);
                // With format 0, the parameter's size is used as the number of nested entries in
                // sub_list[i].list; for example, size 3 prints values 0, 1 and 2 of that sub-list,
                // each with its own format and size.
                if (info.list[i].format == 0)
                {
                    for (int j = 0; j < info.list[i].size; j++)
                    {
                        str = DshLib.DshPtrToFmtDataString(info.sub_list[i].list[j].value, info.sub_list[i].list[j].format, info.sub_list[i].list[j].size);
                        OutLog("        " + j.ToString() + ". value = " + str);
                    }
                }

            }
            OutLog("");
        }
        public static void disp_DshRCmdRsp(ref PrilavelRCmdRsp info)
        {
            OutLog("----- DshRCmdRsp Class Information -----");
            OutLog("    hcack  = " + info.hcack.ToString());
            OutLog("    count  = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                // Each reply entry pairs a parameter name with its ack code.
                OutLog("      " + i.ToString() + ". cp_name = " + info.list[i].cp_name);
                OutLog("         cp_ack   = " + info.list[i].cp_ack.ToString());
            }
            OutLog("");
        }
    }
}
