/*
 * Writes control-job data to the DshLog log as indented text. disp_DshCj walks a ControlJob's
 * attribute list and uses each attribute's attr_index to send its value to one of the helper
 * printers. Those helpers cover text lists, material-out status and spec, pause events,
 * processing-control specs and process-job states. disp_DshS14Rsp, disp_DshCjCmd and
 * disp_DshS16F27Rsp each print a response, a command or a reply on their own. Lists are walked by
 * a count field kept beside them, so each count must not exceed its array's length. Nothing is
 * kept between calls.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_cj_info
    {
        /// <summary>
        /// Appends a newline so each call becomes one log line; every method in this class writes
        /// only through this helper.
        /// </summary>
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        /// <summary>
        /// Prints the job header, then one numbered line per attribute followed by its value. eqid
        /// is passed on only to disp_DshPauseEvent.
        /// </summary>
        static public void disp_DshCj(int eqid, ControlJob info)
        {
            OutLog("----- DshCj - Control Job Class Information");
            OutLog("    objspec    = " + info.objspec);
            OutLog("    objtype    = " + info.objtype);
            OutLog("    objid      = " + info.cjid);
            OutLog("    state      = " + info.state.ToString());
            // attr_count, not the length of attr_list, bounds the loop, so it must not be larger
            // than the list.
            int count = info.attr_count;
            OutLog("    attr_count = " + count.ToString());
            for (int i = 0; i < count; i++)
            {
                OutLog("      " + i.ToString() + ". attrid  = " + info.attr_list[i].attrid +
                    " x=" + info.attr_list[i].attr_index.ToString());
                // The case decides which field of the attribute holds the value: for example,
                // attr_index 0 reads str_data while 1 and 2 read text_list. An index with no case,
                // such as 11, gets only its header line. Case 10 sitting before case 9 does not
                // change which branch runs.
                switch (info.attr_list[i].attr_index)
                {
                    case 0: //ID
                        OutLog ("         objid   = " + info.attr_list[i].str_data);
                        break;
                    case 1: // PRJobID
                        disp_DshTextList(info.attr_list[i].text_list);
                        break;
                    case 2: // CarrierID
                        disp_DshTextList(info.attr_list[i].text_list);
                        break;
                    case 3:
                        OutLog ("         plan    = " + info.attr_list[i].str_data);
                        break;
                    case 4: // MaterialOutStatus
                        disp_DshMaterialOutStatus(info.attr_list[i].status_count, info.attr_list[i].mtrl_out_status);
                        break;
                    case 5: // MaterialOutSpec
                        disp_DshMaterialOutSpec(info.attr_list[i].spec_count, info.attr_list[i].mtrl_out_spec);
                        break;
                    case 6: // PauseEvent
                        disp_DshPauseEvent(eqid, info.attr_list[i].pause_event);
                        break;
                    case 7: // ProcessingCtrlSpec
                        disp_DshProcControlSpec(info.attr_list[i].proc_count, info.attr_list[i].proc_control_spec);
                        break;
                    case 8: // OrderMgmt
                        // num_data is printed as a plain number here, while case 10 turns the same
                        // field into True or False.
                        OutLog ("         order mgmt   = " + info.attr_list[i].num_data.ToString());
                        break;
                    case 10: // StartMethod
                        // num_data 0 logs False, and any other value, such as 2, logs True.
                        if (info.attr_list[i].num_data == 0)
                            OutLog ("         start method = False");
                        else
                            OutLog ("         start method = True");
                        break;
                    case 9: // PRJobState
                        disp_DshPrjStateList (info.attr_list[i].prj_state_list);
                        break;
                }
            }
        }
        /// <summary>
        /// Walks prj_list and state_list with the same index, so both must hold at least count
        /// entries.
        /// </summary>
        static public void disp_DshPrjStateList(DshPrjStateList info)
        {
            OutLog ("         count   = " + info.count.ToString());
            // With count zero or below, only the count line is printed, just as the loop alone
            // would do.
            if (info.count > 0)
            {
                for (int i = 0; i < info.count; i++)
                {   
                    OutLog ("           " + i.ToString() + ". prjid = " + info.prj_list[i]);
                    OutLog ("              state  = " + info.state_list[i].ToString());
                }
            }
        }

        static public void disp_DshTextList(DshTextList info)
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
        /// The count comes in apart from the array, so the caller passes status_count together with
        /// mtrl_out_status.
        /// </summary>
        static public void disp_DshMaterialOutStatus(int count, DshMaterialOutStatus[] list)
        {
            OutLog("         count   = " + count.ToString());
            for (int i = 0; i < count; i++)
            {
                OutLog("           " + i.ToString() + ". status    = " + list[i].status.ToString());
                OutLog("              carid     = " + list[i].car_slot.carid);
                OutLog("              slotcount = " + list[i].car_slot.slot_count.ToString());
                // The slot IDs are listed under their carrier at a deeper indent, bounded by that
                // carrier's slot_count.
                for (int j = 0; j < list[i].car_slot.slot_count; j++)
                {
                    OutLog("                " + j.ToString() + ". " + list[i].car_slot.slotid_list[j].ToString());
                }
            }
        }

        /// <summary>
        /// Each spec prints its source carrier and slots first, then its destination carrier and
        /// slots.
        /// </summary>
        static public void disp_DshMaterialOutSpec(int count, DshMaterialOutSpec[] list)
        {
            OutLog("         count   = " + count.ToString());
            for (int i = 0; i < count; i++)
            {
                OutLog("           " + i.ToString() + ".");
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

        /// <summary>
        /// Each CEID's name comes from a DshCE built from formMain.fm.eqid and the CEID; the eqid
        /// argument is not used for that lookup.
        /// </summary>
        static public void disp_DshPauseEvent(int eqid, DshPauseEvent info)
        {
            OutLog("         count   = " + info.count.ToString());
            if (info.count > 0)
            {
                for (int i = 0; i < info.count; i++)
                {
                    DshCE ce = new DshCE(formMain.fm.eqid, info.ceid_list[i]);
                    OutLog("           " + i.ToString() + ". " + info.ceid_list[i] + "  " + ce.name);
                }
            }
        }

        /// <summary>
        /// For each process job, lists its control rules as name and value, then its output rules
        /// as material status and value.
        /// </summary>
        static public void disp_DshProcControlSpec(int count, DshProcControlSpec[] list)
        {
            OutLog("         count   = " + count.ToString());
            if (count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    OutLog("           " + i.ToString() + ". prjid =  " + list[i].prjobid);
                    // Each rule list carries its own count, so a job can show, say, 2 control
                    // rules and 0 output rules.
                    int con_cnt = list[i].control_rule_list.count;
                    OutLog("             control rule count = " + con_cnt.ToString());
                    for (int j = 0; j < con_cnt; j++)
                    {
                        DshObjPara cp = list[i].control_rule_list.control_list[j];
                        OutLog("              " + j.ToString() + ". name  = " + cp.name);
                        string str;
                        // DshLib.DshPtrToFmtDataString turns the value, its format code and its
                        // size into display text. Every parameter value in these display classes
                        // is printed this way.
                        str = DshLib.DshPtrToFmtDataString(cp.value, cp.format, cp.size);
                        OutLog("                 value = " + str);
                    }

                    int out_cnt = list[i].output_rule_list.count;
                    OutLog("             output rule count  = " + out_cnt.ToString());
                    for (int j = 0; j < out_cnt; j++)
                    {
                        DshStatusPara n = list[i].output_rule_list.output_list[j];
                        OutLog("              " + j.ToString() + ". material status = " + n.status.ToString());
                        string str;
                        str = DshLib.DshPtrToFmtDataString(n.value, n.format, n.size);
                        OutLog("                 value = " + str);
                    }
                }
            }
        }

        /// <summary>
        /// func appears only in the heading, so 16 gives "S14F16"; the body is the same for every
        /// function number.
        /// </summary>
        static public void disp_DshS14Rsp(int func, ControlJobResponse info)
        {
            OutLog("----- Class DshS14Rsp - S14F" + func.ToString() + " -----");
            OutLog("    objack    = " + info.objack.ToString());
            OutLog("    err_count = " + info.count.ToString());
            int count = info.count;
            if (count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    OutLog("      " + i.ToString() + ". errcode = " + info.list[i].errcode.ToString());
                    OutLog("         errtext = " + info.list[i].errtext);
                }
            }
            // The blank line separates this block from the next entry in the log.
            OutLog(""); 
        }

        /// <summary>
        /// Logs a control-job command. The parameter name and value appear only when para_flag is
        /// set.
        /// </summary>
        static public void disp_DshCjCmd(PrilavelCjCmd info)
        {
            OutLog("----- Class DshCjCmd - S16F27 Information");
            OutLog("    cjid    = " + info.cjid);
            OutLog("    cmd     = " + info.cmd.ToString());
            if(info.para_flag)
            {
                OutLog("    cpname = " + info.obj_para.name);
                string data;
                data = DshLib.DshPtrToFmtDataString(info.obj_para.value, info.obj_para.format, info.obj_para.size);
                OutLog("    cpval  = " + data);
            }
        }

        static public void disp_DshS16F27Rsp(DshS16F27Rsp info)
        {
            OutLog("----- Class DshS16F27Rsp ------");
            // acka 0 prints false, and any other byte prints true.
            if (info.acka == (byte)0)
                OutLog("    acka      = false");
            else
                OutLog("    acka      = true");

            // err_flag decides whether errcode and errtext are printed or a "(no error)" line
            // takes their place.
            if (info.err_flag)
            {
                OutLog("    errcode = " + info.errcode.ToString());
                OutLog("    errtext = " + info.errtext);
            }
            else
                OutLog("    (no error)");
            OutLog("");
        }
    }
}
