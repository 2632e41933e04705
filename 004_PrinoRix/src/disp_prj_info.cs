/*
 * Logs process-job records through DshLog.log: the job itself, id lists, S16 responses, a
 * job-state list and a job command. Every list is bounded by its own count field rather than the
 * array length, so each array must hold at least that many entries. The response methods take the
 * S16 function number, which sets the header text and, for function 6 only, adds a job id line.
 * Command parameters go through DshLib.DshPtrToFmtDataString with each entry's value, format and
 * size.
 */
using ObdeLia;
namespace PrinoRix
{
    class disp_prj_info
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_DshPrj(ref DshPrj info)
        {
            OutLog("----- DshPrj Class Information -----");
            OutLog("    prjid          = " + info.prjid);
            OutLog("    state          = " + info.state.ToString());
            OutLog("    mf             = " + info.mf.ToString());
            OutLog("    carid_count    = " + info.carid_count.ToString());
            // One index variable serves three lists in turn (carrier ids, then mid entries, then
            // pause CEIDs), and each loop resets it to zero.
            int i;
            for (i = 0; i < info.carid_count; i++)
            {
                OutLog("       " + i.ToString() + ". " + info.carid_list[i]);
            }
            OutLog("    mid_count      = " + info.mid_count.ToString());
            for (i = 0; i < info.mid_count; i++)
            {
                OutLog("       " + i.ToString() + ". " + info.mid_list[i]);
            }
            OutLog("    prrecipemethod = " + info.prrecipemethod.ToString());
            OutLog("    rcpid          = " + info.rcpid);
            OutLog("    prprocessstart = " + info.prprocessstart.ToString());
            OutLog("    ceid_count     = " + info.ceid_count.ToString());
            // ceid_count is the bound used for pause_ceid_list.
            for (i = 0; i < info.ceid_count; i++)
            {
                OutLog("       " + i.ToString() + ". " + info.pause_ceid_list[i].ToString());
            }
            OutLog("");
        }
        public static void disp_DshPrjIdList(ref DshPrjIdList info)
        {
            OutLog("----- DshPrjIdList Class Information -----");
            OutLog("    id count = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                OutLog("      " + i.ToString() + ". " + info.list[i]);
            }
            OutLog("");
        }
        public static void disp_DshS16Rsp(int func, ref DshS16Rsp info)
        {
            OutLog("----- DshS16Rsp Class - S16F" + func.ToString() + " -----");
            // For func 6 the job id is printed; for any other function number it is left out, and
            // the rest of the layout stays the same.
            if (func == 6)      // S16F6 
            {
                OutLog("    prjobid   = " + info.prjid);
            }
            // acka is shown as a flag: zero prints false and any other value prints true, so acka
            // 1 prints "acka = true".
            if (info.acka == 0) OutLog("    acka      = false");
            else OutLog("    acka      = true");
            int count = info.count;
            OutLog("    err_count = " + count.ToString());
            if (count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    OutLog("      " + i.ToString() + ". errcode = " + info.list[i].errcode.ToString());
                    OutLog("         errtext = " + info.list[i].errtext);
                }
            }
            OutLog("");
        }
        public static void disp_DshS16MultiPrjRsp(int func, ref DshS16MultiPrjRsp info)
        {
            OutLog("----- DshS16MultiPrjRsp Class - S16F" + func.ToString() + " -----");
            int i, count = info.prj_count;
            OutLog("    prj_count = " + count.ToString());
            for (i = 0; i < count; i++)
            {
                OutLog("      " + i.ToString() + ". prjid   = " + info.prj_list[i]);
            }
            // acka maps to false or true in the same way as in disp_DshS16Rsp.
            if (info.acka == 0) OutLog("    acka      = false");
            else OutLog("    acka      = true");
            // count is reused here: it held the job-id count and now takes err_count for the error
            // list.
            count = info.err_count;
            OutLog("    err_count = " + count.ToString());
            for (i = 0; i < count; i++)
            {
                OutLog("      " + i.ToString() + ". errcode = " + info.err_list[i].errcode.ToString());
                OutLog("         errtext = " + info.err_list[i].errtext);
            }
            OutLog("");
        }
        public static void disp_DshPrjStateList(ref DshPrjStateList info)
        {
            OutLog("----- DshPrjStateList Class -----");

            int i, count;
            count = info.count;
            OutLog("   count      = " + count.ToString());
            // prj_list and state_list are parallel, so the state printed under each job id comes
            // from the same index.
            for (i = 0; i < count; i++)
            {
                OutLog("      " + i.ToString() + ". prjid   = " + info.prj_list[i]);
                OutLog("         state   = " + info.state_list[i].ToString());
            }
            OutLog("");

        }
        public static void disp_DshPrjCmd(ref DshPrjCmd info)
        {
            OutLog("----- DshPrjCmd Class -----");
            OutLog("    prjobid  = " + info.prjid);
            OutLog("    command  = " + info.cmd);
            OutLog("    cp count = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                OutLog("      " + i.ToString() + ". cpname = " + info.list[i].name);
                // Each command parameter keeps its value behind a pointer with its own format and
                // size, so each entry is turned into text separately.
                string str = DshLib.DshPtrToFmtDataString(info.list[i].value, info.list[i].format, info.list[i].size);
                OutLog("         cpval  = " + str);
            }
            OutLog("");
        }
    }
}
