/*
 * Logs a PrilavelERCmd: its object spec, its command, and each parameter. For each parameter it
 * picks one display: a single value, a list of values from sub_list, or nested named parameters
 * from mlist. The lists are indexed in step with info.list, so sub_list and mlist must have an
 * entry at each used index.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_erc_info
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        static public void disp_DshERCmd(PrilavelERCmd info)
        {
            OutLog ("----- DshERCmd Class Information -----");
            OutLog ("    objspec    = " + info.objspec);
            OutLog ("    command    = " + info.cmd);
            OutLog ("    para count = " + info.count.ToString());
            int cnt;

            for (int i = 0; i < info.count; i++)
            {
                // The name always comes from para_list[0] and is printed before the count check,
                // so an entry with count 0 shows only its name.
                OutLog ("      " + i.ToString() + ". cpname = " + info.list[i].para_list[0].name);
                cnt = info.list[i].count;
                if (cnt == 0)
                    continue;
                // The branches are tried in order. With multi_flag 0 and no sub_list entry, one
                // value is shown. Any non-null sub_list entry comes next, even when multi_flag is
                // 1. Only after that does multi_flag 1 read mlist. In any other case nothing more
                // is printed.
                if (info.list[i].multi_flag == 0 && info.sub_list[i] == null)
                {
                    string data;
                    data = DshLib.DshPtrToFmtDataString(info.list[i].para_list[0].value, info.list[i].para_list[0].format, info.list[i].para_list[0].size);
                    OutLog ("         cpval  = " + data);
                }
                else if (info.sub_list[i] != null)
                {
                    OutLog ("         multi data count = " + info.sub_list[i].count.ToString());
                    for (int j = 0; j < info.sub_list[i].count; j++)
                    {
                        string data;
                        data = DshLib.DshPtrToFmtDataString(info.sub_list[i].data_list[j].value, info.sub_list[i].data_list[j].format, info.sub_list[i].data_list[j].size);
                        OutLog("           " + j.ToString() + ", cpval  = " + data);
                    }
                }
                else if (info.list[i].multi_flag == 1)
                {
                    OutLog("         multi para count = " + info.mlist[i].count.ToString());
                    for (int j = 0; j < info.mlist[i].count; j++)
                    {
                        OutLog ("        " + j.ToString() + ". cpname = " + info.mlist[i].para_list[j].name);
                        string data;
                        data = DshLib.DshPtrToFmtDataString(info.mlist[i].para_list[j].value, info.mlist[i].para_list[j].format, info.mlist[i].para_list[j].size);
                        OutLog ("            cpval  = " + data);
                    }
                }
            }
            OutLog ("");
        }
    }
}
