/*
 * Logs a remote command with its parameters, and the reply's hcack with an acknowledgement for
 * each named parameter. Parameter values are formatted by DshLib from value, format and size.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_rc_info
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        static public void disp_DshRCmd(PrilavelRCmd info)
        {
            OutLog ("----- DshRCmd Class Information -----");
            OutLog ("    rcmd       = " + info.cmd);
            OutLog ("    para count = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                OutLog ("      " + i.ToString() + ". cp name = " + info.list[i].name);
                string str;
                str = DshLib.DshPtrToFmtDataString(info.list[i].value, info.list[i].format, info.list[i].size);
                OutLog ("         cp val  = " + str);
                // Format 0 marks a list parameter. Its elements are then printed from sub_list[i],
                // after the parameter's own value line.
                if(info.list[i].format == 0) // list
                {
                    // For a list, size is the element count, so a size of 4 prints elements 0 to 3
                    // from sub_list[i].list.
                    for(int j = 0; j < info.list[i].size; j++)
                    {
                        str = DshLib.DshPtrToFmtDataString(info.sub_list[i].list[j].value, info.sub_list[i].list[j].format, info.sub_list[i].list[j].size);
                        OutLog ("        " + j.ToString() + ". value = " + str);
                    }
                }
            }
            OutLog ("");
        }

        static public void disp_DshRCmdRsp(PrilavelRCmdRsp info)
        {
            OutLog ("----- DshRCmdRsp Class Information -----");
            OutLog ("    hcack  = " + info.hcack.ToString());
            OutLog ("    count  = " + info.count.ToString());
            for(int i = 0; i < info.count; i++)
            {
                // Each entry pairs a parameter name with its own ack code.
                OutLog ("      " + i.ToString() + ". cp_name = " + info.list[i].cp_name);
                OutLog ("         cp_ack   = " + info.list[i].cp_ack.ToString());
            }
            OutLog ("");
        }

    }
}
