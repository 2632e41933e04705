/*
 * Logs control job data. disp_DshCj prints the job header, then each attribute through the field
 * or helper that attr_index selects, and the helpers print nested lists at fixed indents under the
 * attribute line. The remaining methods log S14 responses, S16F27 job commands and their replies.
 */
using System;

namespace PrinoRix
{
	class disp_cj_info
	{
		private static void OutLog(String str)
		{
			DshLog.log(str + "\n");
		}

		public static void disp_DshCj(int eqid, ref ObdeLia.ControlJob info)
		{
			OutLog("----- DshCj - Control Job Class Information");
			OutLog("    objspec    = " + info.objspec);
			OutLog("    objtype    = " + info.objtype);
			OutLog("    objid      = " + info.cjid);
			OutLog("    state      = " + info.state.ToString());
			int attr_count = info.attr_count;
			OutLog("    attr_count = " + attr_count.ToString());
			for (int i = 0; i < attr_count; i++)
			{
				OutLog("      " + i.ToString() + ". attrid  = " + info.attr_list[i].attrid + " x=" + info.attr_list[i].attr_index.ToString());
				// attr_index selects the member that holds the data. 0 and 3 use str_data, 1 and 2
				// a text list, 4 to 7 the material, pause and process structures, 8 and 10
				// num_data, and 9 the project job state list. Any other value prints only the
				// attrid line.
				switch (info.attr_list[i].attr_index)
				{
					case 0:
						OutLog("         objid   = " + info.attr_list[i].str_data);
						break;
					case 1:
						disp_DshTextList(ref info.attr_list[i].text_list);
						break;
					case 2:
						disp_DshTextList(ref info.attr_list[i].text_list);
						break;
					case 3:
						OutLog("         plan    = " + info.attr_list[i].str_data);
						break;
					case 4:
						// The status and spec counts come from the attribute rather than the
						// arrays, and they bound the helper loops.
						disp_DshMaterialOutStatus(info.attr_list[i].status_count, ref info.attr_list[i].mtrl_out_status);
						break;
					case 5:
						disp_DshMaterialOutSpec(info.attr_list[i].spec_count, ref info.attr_list[i].mtrl_out_spec);
						break;
					case 6:
						disp_DshPauseEvent (eqid, ref info.attr_list[i].pause_event);
						break;
					case 7:
						disp_DshProcControlSpec(info.attr_list[i].proc_count, ref info.attr_list[i].proc_control_spec);
						break;
					case 8:
						OutLog("         order mgmt   = " + info.attr_list[i].num_data.ToString());
						break;
					// num_data is shown as a flag: 0 prints False and any other value prints True.
					case 10:
						if (info.attr_list[i].num_data == 0) OutLog("         start method = False");
						else OutLog("         start method = True");
						break;
					case 9:
						disp_DshPrjStateList(ref info.attr_list[i].prj_state_list);
						break;
				}
			}
		}

		public static void disp_DshPrjStateList(ref ObdeLia.DshPrjStateList info)
		{
			// prj_list and state_list are paired by position, and both are read up to count.
			OutLog("         count   = " + info.count.ToString());
			if (info.count > 0)
			{
				for (int i = 0; i < info.count; i++)
				{
					OutLog("           " + i.ToString() + ". prjid = " + info.prj_list[i]);
					OutLog("              state  = " + info.state_list[i].ToString());
				}
			}
		}

		public static void disp_DshTextList(ref ObdeLia.DshTextList info)
		{
			OutLog("         count   = " + info.count.ToString());
			if (info.count > 0)
			{
				for (int i = 0; i < info.count; i++)
				{
					OutLog("           " + i.ToString() + ". " + info.text_list[i]);
				}
			}
		}

		/// <summary>
		/// count is given separately and must not exceed the array length; each entry prints its
		/// status, carrier id and that carrier's slot ids.
		/// </summary>
		public static void disp_DshMaterialOutStatus(int count, ref ObdeLia.DshMaterialOutStatus[] list)
		{
			OutLog("         count   = " + count.ToString());
			for (int i = 0; i < count; i++)
			{
				OutLog("           " + i.ToString() + ". status    = " + list[i].status.ToString());
				OutLog("              carid     = " + list[i].car_slot.carid);
				OutLog("              slotcount = " + list[i].car_slot.slot_count.ToString());
				for (int j = 0; j < list[i].car_slot.slot_count; j++)
				{
					OutLog("                " + j.ToString() + ". " + list[i].car_slot.slotid_list[j].ToString());
				}
			}
		}

		public static void disp_DshMaterialOutSpec(int count, ref ObdeLia.DshMaterialOutSpec[] list)
		{
			OutLog("         count   = " + count.ToString());
			for (int i = 0; i < count; i++)
			{
				OutLog("           " + i.ToString() + ".");
				// The source carrier and its slots are printed first, then the destination, each
				// with its own slot count.
				OutLog("              src carid = " + list[i].src_car_slot.carid);
				OutLog("              slotcount = " + list[i].src_car_slot.slot_count.ToString());
				for (int j = 0; j < list[i].src_car_slot.slot_count; j++)
				{
					OutLog("                " + j.ToString() + ". " + list[i].src_car_slot.slotid_list[j].ToString());
				}
				OutLog("              dst carid = " + list[i].dst_car_slot.carid);
				OutLog("              slotcount = " + list[i].dst_car_slot.slot_count.ToString());
				for (int j = 0; j < list[i].dst_car_slot.slot_count; j++)
				{
					OutLog("                " + j.ToString() + ". " + list[i].dst_car_slot.slotid_list[j].ToString());
				}
			}
		}

		public static void disp_DshPauseEvent(int eqid, ref ObdeLia.DshPauseEvent info)
		{
			OutLog("         count   = " + info.count.ToString());
			if (info.count > 0)
			{
				for (int i = 0; i < info.count; i++)
				{
					// The event name is looked up with formMain.fm.eqid rather than the eqid
					// argument.
					ObdeLia.DshCE ce_class = new ObdeLia.DshCE(formMain.fm.eqid, info.ceid_list[i]);
					OutLog("           " + i.ToString() + ". " + info.ceid_list[i] + "  " + ce_class.name);
				}
			}
		}

		public static void disp_DshProcControlSpec(int count, ref ObdeLia.DshProcControlSpec[] list)
		{
			OutLog("         count   = " + count.ToString());
			if (count > 0)
			{
				// Each project job prints its control rules as name and value, then its output
				// rules as material status and value; every value is decoded from its pointer with
				// format and size.
				for (int i = 0; i < count; i++)
				{
					OutLog("           " + i.ToString() + ". prjid =  " + list[i].prjobid);
					int list_count = list[i].control_rule_list.count;
					OutLog("             control rule count = " + list_count.ToString());
					for (int j = 0; j < list_count; j++)
					{
						ObdeLia.DshObjPara pp = list[i].control_rule_list.control_list[j];
						OutLog("              " + j.ToString() + ". name  = " + pp.name);
						String str = ObdeLia.DshLib.DshPtrToFmtDataString(pp.value, pp.format, pp.size);
						OutLog("                 value = " + str);
					}
					list_count = list[i].output_rule_list.count;
					OutLog("             output rule count  = " + list_count.ToString());
					for (int j = 0; j < list_count; j++)
					{
						ObdeLia.DshStatusPara qq = list[i].output_rule_list.output_list[j];
						OutLog("              " + j.ToString() + ". material status = " + qq.status.ToString());
						String str = ObdeLia.DshLib.DshPtrToFmtDataString(qq.value, qq.format, qq.size);
						OutLog("                 value = " + str);
					}
				}
			}
		}

		public static void disp_DshS14Rsp(int func, ref ObdeLia.ControlJobResponse info)
		{
			// func only labels the heading, so a func of 10 prints S14F10.
			OutLog("----- Class DshS14Rsp - S14F" + func.ToString() + " -----");
			OutLog("    objack    = " + info.objack.ToString());
			OutLog("    err_count = " + info.count.ToString());
			int count = info.count;
			if (count > 0)
			{
				for (int i = 0; i < info.count; i++)
				{
					OutLog("      " + i.ToString() + ". errcode = " + info.list[i].errcode.ToString());
					OutLog("         errtext = " + info.list[i].errtext);
				}
			}
			OutLog("");
		}

		public static void disp_DshCjCmd(ref ObdeLia.PrilavelCjCmd info)
		{
			OutLog("----- Class DshCjCmd - S16F27 Information");
			OutLog("    cjid    = " + info.cjid);
			OutLog("    cmd     = " + info.cmd.ToString());
			// The command parameter name and value are printed only when para_flag is set.
			if (info.para_flag)
			{
				OutLog("    cpname = " + info.obj_para.name);
				String str = ObdeLia.DshLib.DshPtrToFmtDataString(info.obj_para.value, info.obj_para.format, info.obj_para.size);
				OutLog("    cpval  = " + str);
			}
		}

		public static void disp_DshS16F27Rsp(ref ObdeLia.DshS16F27Rsp info)
		{
			OutLog("----- Class DshS16F27Rsp ------");
			// acka 0 prints false and any other value prints true; errcode and errtext are printed
			// only when err_flag is set.
			if (info.acka == 0) OutLog("    acka      = false");
			else OutLog("    acka      = true");
			if (info.err_flag)
			{
				OutLog("    errcode = " + info.errcode.ToString());
				OutLog("    errtext = " + info.errtext);
			}
			else OutLog("    (no error)");
			OutLog("");
		}
	}
}
