/*
 * Logs trace definitions and collected trace samples. disp_DshTrace prints the trace settings and
 * builds a DshSV for each svid to show its name. disp_DshTraceData walks the sample values, which
 * are stored flat, group after group, and hands each one to disp_a_trace_data. That method prints
 * a scalar value or recurses into a list value with deeper indentation.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_trace_info
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_DshTrace(int eqid, ref PrilavelTrace info)
        {
            OutLog("----- DshTrace Class Information -----");
            OutLog("    traceid      = " + info.traceid);
            OutLog("    dsper        = " + info.dsper);
            OutLog("    total_sample = " + info.total_sample.ToString());
            OutLog("    group size   = " + info.group_size.ToString());
            OutLog("    svid_count   = " + info.svid_count.ToString());

            if (info.svid_count > 0)
            {
                DshSV sv;
                for (int i = 0; i < info.svid_count; i++)
                {
                    // A DshSV is built for each svid with eqid so its id and name can be printed;
                    // the id is left-padded to 5 characters.
                    sv = new DshSV(eqid, info.svid_list[i]);
                    OutLog("      " + i.ToString()
                            + ". " + DshLib.LeftPad(sv.id.ToString(),5)
                            + "  " + sv.name);
                }
            }
        }

        public static void disp_DshTraceData(int eqid, ref DshTraceData info)
        {
            OutLog("----- DshTraceDatas Class Information -----");
            OutLog("    traceid   = " + info.traceid);
            OutLog("    smpln     = " + info.sample_no.ToString());
            OutLog("    stime     = " + info.sample_time);
            DshSV sv;

            int cnt = info.count;
            OutLog("    count     = " + cnt.ToString());

            // The group count comes from the trace definition attached to the data, not from the
            // sample itself.
            int g_size = info.trace_class.group_size;

            for (int j = 0; j < g_size; j++)
            {
                OutLog("     g-" + j.ToString());
            
                for (int i = 0; i < info.vid_count; i++)
                {
                    // Values are stored group after group; with vid_count 3, group 1 variable 2 is
                    // list[1*3+2] = list[5].
                    int k = j * info.vid_count + i;
                    // The name is looked up by the same position i as the value, so svid_list and
                    // each group's values must be in the same order.
                    sv = new DshSV(eqid, info.trace_class.svid_list[i]);
                    OutLog("        " + i.ToString()
                            + ". svid = " + sv.id.ToString()
                            + "  " + sv.name);
                    disp_a_trace_data(eqid, ref info, info.list[k], 0);
                }
            }
        }
        /// <summary>
        /// Prints one value. A non-zero format prints formatted data; format 0 marks a list, whose
        /// count children are printed recursively at lvl + 1, adding two spaces per level. For
        /// example, a list of two scalars at lvl 0 prints L-size = 2, then both sval lines indented
        /// two extra spaces.
        /// </summary>
        public static void disp_a_trace_data(int eqid, ref DshTraceData info, PrilavelV_Value vinfo, int lvl)
        {
            DshSV sv = new DshSV(vinfo.vid);

            string str2;
            int i;
            if (vinfo.format != 0)
            {
                str2 = DshLib.DshPtrToFmtDataString(vinfo.value, vinfo.format, vinfo.size);
                str2 = "           sval = " + str2;
                for (i = 0; i < lvl; i++) { str2 = "  " + str2; }
                OutLog(str2);
            }
            else
            {
                int n = vinfo.count;
                str2 = n.ToString();
                str2 = "           L-size = " + str2;
                for (i = 0; i < lvl; i++) { str2 = "  " + str2; }
                OutLog(str2);
                if (n > 0)
                {
                    for (i = 0; i < n; i++)
                    {
                        disp_a_trace_data(eqid, ref info, vinfo.v_L_list.list[i], lvl + 1);
                    }
                }
            }
        }
    }
}
