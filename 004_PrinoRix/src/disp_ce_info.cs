/*
 * Logs collection event and report contents, looking up names per id through DshCE, DshReport and
 * DshV. Each variable value is then walked recursively by disp_DshV_Value, where list values nest
 * one indent level deeper per level.
 */
using System;

namespace PrinoRix
{
	class disp_ce_info
	{
		private static void OutLog(String str)
		{
			DshLog.log(str + "\n");
		}

		public static void disp_DshCeContent(int eqid, ref ObdeLia.PrilavelCeContent info)
		{
			OutLog("----- DshCeContent Class Information-----");

			ObdeLia.DshCE ce_class = new ObdeLia.DshCE(eqid, info.ceid);
			OutLog("  ceid      = " + info.ceid.ToString() + "  " + ce_class.name);
			
			// When the display mode returns 0, only the header and the event id line are written
			// and the reports are skipped.
			if (formMain.fm.get_s6f11_disp_mode () == 0) return; // 表示しない
			
			int rp_count = info.count;
			OutLog("  rp count  = " + rp_count.ToString());
			if (rp_count > 0)
			{
				for (int i = 0; i < rp_count; i++)
				{
					ObdeLia.DshReport rp_class = new ObdeLia.DshReport(eqid, info.rp_list[i].rpid);
					OutLog("  " + i.ToString() + ". " + info.rp_list[i].rpid.ToString() + "  " + rp_class.name);

					int v_count = info.rp_list[i].count;
					OutLog("    v count = " + v_count.ToString());
					if (v_count > 0)
					{
						for (int j = 0; j < v_count; j++)
						{
							ObdeLia.PrilavelV_Value vl_class = info.rp_list[i].v_list[j];
							disp_DshV_Value(eqid, ref vl_class, j, 0);
						}
					}
					rp_class.Dispose();
				}
			}
			ce_class.Dispose();
		}

		public static void disp_DshRpContent(int eqid, ref ObdeLia.PrilavelRpContent info)
		{
			OutLog("----- DshRpContent Class Information-----");

			ObdeLia.DshReport rp_class = new ObdeLia.DshReport(eqid, info.rpid);
			OutLog("    rpid      = " + info.rpid.ToString() + "  " + rp_class.name);

			int v_count = info.count;
			OutLog("    v count   = " + v_count.ToString());
			if (v_count > 0)
			{
				for (int i = 0; i < v_count; i++)
				{
					ObdeLia.PrilavelV_Value vl_class = info.v_list[i];
					disp_DshV_Value(eqid, ref vl_class, i, 0);
				}
			}
			rp_class.Dispose();
		}

		/// <summary>
		/// lvl sets the extra indent at four spaces per level, so a value at lvl 2 gets 8 spaces
		/// ahead of the base 4.
		/// </summary>
		public static void disp_DshV_Value(int eqid, ref ObdeLia.PrilavelV_Value info, int i, int lvl)
		{
			ObdeLia.DshV v_class = new ObdeLia.DshV(eqid, info.vid);

			String indent = "";
			for (int j = 0; j < lvl; j++) indent = "    " + indent;

			OutLog(indent + "    " + i.ToString() + ". vid =" + info.vid.ToString() + "  " + v_class.name);
			OutLog(indent + "       format = " + info.format.ToString());
			OutLog(indent + "       size   = " + info.size.ToString());
			// Format 0 marks a list: instead of a value line, its count children in v_L_list are
			// printed recursively at lvl + 1.
			if (info.format == 0)
			{
				int v_count = info.count;
				for (int j = 0; j < v_count; j++)
				{
					disp_DshV_Value(eqid, ref info.v_L_list.list[j], j, lvl + 1);
				}
			}
			else
			{
				// Other formats decode the raw value pointer using its format and size.
				String val = ObdeLia.DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
				OutLog(indent + "       v value= " + val);
			}
			v_class.Dispose();
		}
	}
}
