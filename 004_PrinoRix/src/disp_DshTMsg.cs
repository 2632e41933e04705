/*
 * Writes terminal message objects to the log one line per field, each ending in a newline, with a
 * blank line closing the block; the multi form lists its first count texts numbered from 0.
 */
using System;

namespace PrinoRix
{
	class disp_DshTMsg
	{
		private static void OutLog(String str)
		{
			DshLog.log(str + "\n");
		}

		public static void disp_DshTermMsg(ref ObdeLia.DshTermMsg info)
		{
			OutLog("----- DshTermMsg Class Information -----");
			OutLog("    tid   = " + info.tid.ToString());
			OutLog("    text  = " + info.text);
			OutLog("");
		}

		public static void disp_DshTermMultiMsg(ref ObdeLia.DshTermMultiMsg info)
		{
			OutLog("----- DshTermMultiMsg Class Information -----");
			OutLog("    tid   = " + info.tid.ToString());
			OutLog("    count = " + info.count.ToString());
			for (int i = 0; i < info.count; i++)
			{
				OutLog("      " + i.ToString() + ". " + info.list[i]);
			}
			OutLog("");
		}
	}
}
