/*
 * Logs a carrier object. disp_DshCar prints the carrier fields and then every slot, disp_car_slot
 * prints only the slots, and both hand each slot to disp_slot_info.
 */
using System;

namespace PrinoRix
{
	class disp_car_info
	{
		private static void OutLog(String str)
		{
			DshLog.log(str + "\n");
		}

		public static void disp_DshCar(ref ObdeLia.DshCar info)
		{
			OutLog("----- DshCar Class information -----");
			OutLog("    carid      = " + info.carid);
			OutLog("    capacity   = " + info.capacity.ToString());
			OutLog("    usage      = " + info.usage);
			OutLog("    location   = " + info.location);
			OutLog("    map status = " + info.map_status.ToString());
			OutLog("    acc status = " + info.acc_status.ToString());
			OutLog("    Id  status = " + info.id_status.ToString());
			OutLog("    slot count = " + info.slot_count.ToString());
			// slot_count decides how many slot_list entries are read, so it must not exceed the
			// array length; zero prints no slot lines.
			if (info.slot_count > 0)
			{
				for (int i = 0; i < info.slot_count; i++)
				{
					disp_slot_info(i, ref info.slot_list[i]);
				}
			}
			OutLog("");
		}

		public static void disp_car_slot(ref ObdeLia.DshCar info)
		{
			OutLog("----- DshCar.slot_list Information -----");
			OutLog("    slot count = " + info.slot_count.ToString());
			if (info.slot_count > 0)
			{
				for (int i = 0; i < info.slot_count; i++)
				{
					disp_slot_info(i, ref info.slot_list[i]);
				}
			}
			OutLog("");
		}

		public static void disp_slot_info(int i, ref ObdeLia.PrilavelCarSlot info)
		{
			// The slot index i is passed through DshLib.LeftPad with width 2 before the slot's own
			// id.
			OutLog ("     " + ObdeLia.DshLib.LeftPad (i.ToString (), 2) + ". slotid     = " + info.id.ToString ());
			OutLog ("        mid         = " + info.mid);
			OutLog ("        substid     = " + info.substid);
			OutLog ("        location    = " + info.location);
		}
	}
}
