/*
 * Logs an enhanced remote command: the object spec, the command and each parameter, whose value is
 * printed in one of three shapes chosen per parameter.
 */
using System;

namespace PrinoRix
{
	class disp_erc_info
	{
		private static void OutLog(String str)
		{
			DshLog.log(str + "\n");
		}

		public static void disp_DshERCmd(ref ObdeLia.PrilavelERCmd info)
		{
			OutLog("----- DshERCmd Class Information -----");
			OutLog("    objspec    = " + info.objspec);
			OutLog("    command    = " + info.cmd);
			OutLog("    para count = " + info.count.ToString());
			for (int i = 0; i < info.count; i++)
			{
				// The name always comes from para_list[0], so it is read even for a parameter with
				// count 0, which then prints nothing more.
				OutLog("      " + i.ToString() + ". cpname = " + info.list[i].para_list[0].name);
				int count = info.list[i].count;
				if (count == 0)
				{               // no parameter
					continue;
				}
				else
				{
					// Branch order matters. A non-null sub_list is treated as multi-data even when
					// multi_flag is 1, and multi_flag 1 reaches the nested-parameter branch only
					// when sub_list is null. Other flag values with no sub_list print no value.
					if (info.list[i].multi_flag == (UInt32)0 && info.sub_list[i] == null)
					{  // Normaly parameter
						String str = ObdeLia.DshLib.DshPtrToFmtDataString(info.list[i].para_list[0].value, info.list[i].para_list[0].format, info.list[i].para_list[0].size);
						OutLog("         cpval  = " + str);
					}
					else if (info.sub_list[i] != null)
					{     // Muti-data parameter
						OutLog("         multi data count = " + info.sub_list[i].count.ToString());
						for (int j = 0; j < info.sub_list[i].count; j++)
						{
							String str = ObdeLia.DshLib.DshPtrToFmtDataString(info.sub_list[i].data_list[j].value, info.sub_list[i].data_list[j].format, info.sub_list[i].data_list[j].size);
							OutLog("           " + j.ToString() + ", cpval  = " + str);
						}
					}
					else if (info.list[i].multi_flag == (UInt32)1)
					{               // Muti-parameter
						OutLog("         multi para count = " + info.mlist[i].count.ToString());
						for (int j = 0; j < info.mlist[i].count; j++)
						{
							OutLog("        " + j.ToString() + ". cpname = " + info.mlist[i].para_list[j].name);
							String str = ObdeLia.DshLib.DshPtrToFmtDataString(info.mlist[i].para_list[j].value, info.mlist[i].para_list[j].format, info.mlist[i].para_list[j].size);
							OutLog("            cpval  = " + str);
						}
					}
				}
			}
			OutLog("");
		}
	}
}
