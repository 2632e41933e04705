/*
 * Writes alarm objects to the log as indented field lines closed by a blank line; the list form
 * prints the first count alarms numbered from 0.
 */
using System;

namespace PrinoRix
{
	class disp_alarm
	{
		private static void OutLog(String str)
		{
			DshLog.log(str + "\n");
		}

		public static void disp_S5F1(ref ObdeLia.DshAlarm info)
		{
			OutLog("----- DshAlarm Class Information -----");
			OutLog("    alid  = " + info.alid + "  " + info.name);
			OutLog("    on_off= " + info.on_off.ToString());
			// The alarm code is shown as two-digit lowercase hex, so a code of 10 prints as 0x0a.
			OutLog("    alcd  = 0x" + info.alcd.ToString("x2"));
			OutLog("    altx  = " + info.altx);
			OutLog("");
		}

		public static void disp_DshAlarmList(ref ObdeLia.PrilavelAlarmList info)
		{
			OutLog("----- DshAlarmList Class Information -----");
			OutLog("    count  = " + info.count.ToString());
			for (int i = 0; i < info.count; i++)
			{
				OutLog("      " + i.ToString() + ". alcd = 0x" + info.list[i].alcd.ToString("x2"));
				OutLog("         alid = " + info.list[i].alid.ToString() + " ");
				OutLog("         altx = " + info.list[i].altx);
			}
			OutLog("");
		}

	}
}
