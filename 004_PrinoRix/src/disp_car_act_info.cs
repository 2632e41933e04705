/*
 * Logs a carrier action: the action and carrier id, then each attribute with its attrid and the
 * one field that attr_index selects, closing with a blank line.
 */
using System;

namespace PrinoRix
{
	class disp_car_act_info
	{
		private static void OutLog(String str)
		{
			DshLog.log(str + "\n");
		}

		public static void disp_DshCardAction(ref ObdeLia.PrilavelCarAction info)
		{
			OutLog("----- DshCarAction Class Information -----");
			OutLog("    action    = " + info.caction);
			OutLog("    carid     = " + info.carid);
			OutLog("    attr count= " + info.count.ToString());
			for (int i = 0; i < info.count; i++)
			{
				OutLog("      " + i.ToString() + ". attrid    = " + info.list[i].attrid);
				// attr_index decides which field of the attribute holds data; indexes outside 0 to
				// 10 print only the attrid line.
				switch (info.list[i].attr_index)
				{
					case 0:
						OutLog("         objtype   = " + info.list[i].objtype);
						break;
					case 1:
						OutLog("         objid     = " + info.list[i].objid);
						break;
					case 2:
						OutLog("         capacity  = " + info.list[i].capacity.ToString());
						break;
					case 3:
						OutLog("         access_status = " + info.list[i].access_status.ToString());
						break;
					case 4:
						OutLog("         id_status = " + info.list[i].id_status.ToString());
						break;
					// lotid_list and subst_list are paired by position and content_map.count
					// bounds both, so each must hold at least that many entries.
					case 5: // Contentnmap
						OutLog("         contentnmap ");
						OutLog("           count  = " + info.list[i].content_map.count.ToString());
						for (int k = 0; k < info.list[i].content_map.count; k++)
						{
							OutLog("             " + k.ToString() + ". lotid   = " + info.list[i].content_map.lotid_list[k]);
							OutLog("                substid = " + info.list[i].content_map.subst_list[k]);
						}
						break;
					case 6:
						OutLog("         location  = " + info.list[i].location);
						break;
					case 7:	// SlotMap
						OutLog("         slotmap ");
						OutLog("           count   = " + info.list[i].slot_map.count.ToString());
						// Prints only the slot ids, numbered from 0; slot_map.count must not
						// exceed the length of slotid_list.
						for (int k = 0; k < info.list[i].slot_map.count; k++)
						{
							OutLog("             " + k.ToString() + ". slotid   =" + info.list[i].slot_map.slotid_list[k].ToString());
						}
						break;
					case 8:
						OutLog("         map_status= " + info.list[i].map_status.ToString());
						break;
					case 9:
						OutLog("         subst count= " + info.list[i].subst_count.ToString());
						break;
					case 10:
						OutLog("         usage     = " + info.list[i].usage);
						break;
				}
			}
			OutLog("");
		}
	}
}
