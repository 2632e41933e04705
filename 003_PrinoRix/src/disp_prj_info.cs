/*
 * Logs process-job data: a full DshPrj, lists of job IDs and job states, a job command with its
 * parameters, and S16 replies for one job or several. Replies print acka as true or false, then
 * their error list. Lists are walked by count fields, which must not exceed their arrays. Nothing
 * here changes the objects it is given.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_prj_info
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        /// <summary>
        /// Prints the job's fields in a fixed order, with the carrier and material ID lists placed
        /// between them and the pause CEIDs at the end.
        /// </summary>
        static public void disp_DshPrj(DshPrj info)
        {
            OutLog ("----- DshPrj Class Information -----");
            OutLog ("    prjid          = " + info.prjid);
            OutLog ("    state          = " + info.state.ToString());
            OutLog ("    mf             = " + info.mf.ToString());
            OutLog ("    carid_count    = " + info.carid_count.ToString());
            for (int i = 0; i < info.carid_count; i++)
            {
                OutLog ("       " + i.ToString() + ". " + info.carid_list[i]);
            }
            OutLog ("    mid_count      = " + info.mid_count.ToString());
            for (int i = 0; i < info.mid_count; i++)
            {
                OutLog ("       " + i.ToString() + ". " + info.mid_list[i]);
            }

            OutLog ("    prrecipemethod = " + info.prrecipemethod.ToString());
            OutLog ("    rcpid          = " + info.rcpid);
            OutLog ("    prprocessstart = " + info.prprocessstart.ToString());

            // ceid_count bounds pause_ceid_list, so the two must agree.
            OutLog ("    ceid_count     = " + info.ceid_count.ToString());
            for (int i = 0; i < info.ceid_count; i++)
            {
                OutLog ("       " + i.ToString() + ". " + info.pause_ceid_list[i].ToString());
            }
            OutLog ("");
        }
        static public void disp_DshPrjIdList(DshPrjIdList info)
        {
            OutLog("----- DshPrjIdList Class Information -----");
            OutLog("    id count = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                OutLog("      " + i.ToString() + ". " + info.list[i]);
            }
            OutLog("");
        }
        
        /// <summary>
        /// func is shown in the heading and also decides whether the job ID is printed.
        /// </summary>
        static public void disp_DshS16Rsp(int func, DshS16Rsp info)
        {
            OutLog ("----- DshS16Rsp Class - S16F" + func.ToString() + " -----");
            // Only function 6 prints the job ID; any other number, such as 12, starts at acka.
            if (func == 6)
            {
                OutLog ("    prjobid   = " + info.prjid );
            }
            // acka 0 is printed as false, and any non-zero byte as true.
            if (info.acka == (byte)0)
                OutLog ("    acka      = false");
            else
                OutLog ("    acka      = true");
            int count = info.count;
            OutLog ("    err_count = " + count.ToString());
            if (count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    OutLog ("      " + i.ToString() + ". errcode = " + info.list[i].errcode.ToString());
                    OutLog ("         errtext = " + info.list[i].errtext);
                }
            }
            OutLog ("");
        }
        
        /// <summary>
        /// Prints the job IDs first, then acka and the errors. The two lists have separate counts,
        /// so 3 jobs can come with 0 errors.
        /// </summary>
        static public void disp_DshS16MultiPrjRsp(int func, DshS16MultiPrjRsp info)
        {
            OutLog("----- DshS16MultiPrjRsp Class - S16F" + func.ToString() + " -----");
            int i;
            int count = info.prj_count;
            OutLog ("    prj_count = " + count.ToString());
            for (i = 0; i < count; i++)
            {
                OutLog ("      " + i.ToString() + ". prjid   = " + info.prj_list[i]);
            }

            if (info.acka == (byte)0)
                OutLog ("    acka      = false");
            else
                OutLog ("    acka      = true");

            // i and count are reused for the error loop once the job list is done.
            count = info.err_count;
            OutLog ("    err_count = " + count.ToString());
            for (i = 0; i < count; i++)
            {
                OutLog ("      " + i.ToString() + ". errcode = " + info.err_list[i].errcode.ToString());
                OutLog ("         errtext = " + info.err_list[i].errtext);
            }
            OutLog("");
        }
        /// <summary>
        /// Same walk as the state-list printer in disp_cj_info, but with its own heading, a
        /// shallower indent and a closing blank line.
        /// </summary>
        static public void disp_DshPrjStateList(DshPrjStateList info)
        {
            OutLog ("----- DshPrjStateList Class -----");
            int i;
            int count = info.count;
            OutLog ("   count      = " + count.ToString());
            for(i = 0; i < count; i++)
            {
                OutLog ("      " + i.ToString() + ". prjid   = " + info.prj_list[i]);
                OutLog ("         state   = " + info.state_list[i].ToString());
            }
            OutLog ("");
        }

        /// <summary>
        /// Prints the job ID and command, then each command parameter by name and formatted value.
        /// </summary>
        static public void disp_DshPrjCmd(DshPrjCmd info)
        {
            OutLog ("----- DshPrjCmd Class -----");
            OutLog ("    prjobid  = " + info.prjid);
            OutLog ("    command  = " + info.cmd);
            OutLog ("    cp count = " + info.count.ToString());
            for(int i = 0; i < info.count; i++)
            {
                OutLog ("      " + i.ToString() + ". cpname = " + info.list[i].name);
                string data;
                data = DshLib.DshPtrToFmtDataString(info.list[i].value, info.list[i].format, info.list[i].size);
                OutLog ("         cpval  = " + data);
            }
            OutLog ("");
        }
    }
}
