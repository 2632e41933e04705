/*
 * Logs trace settings and trace values. disp_DshTrace lists the traced status variable ids with
 * names looked up per id, while disp_a_trace_data prints one value and calls itself for each
 * element of a list-format value, indenting deeper levels further.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_trace_info
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void disp_DshTrace(int eqid, PrilavelTrace info)
        {
            OutLog("----- DshTrace Class Information -----");

            OutLog("    traceid      = " + info.traceid);
            OutLog("    dsper        = " + info.dsper);
            OutLog("    total_sample = " + info.total_sample.ToString());
            OutLog("    group size   = " + info.group_size.ToString());
            OutLog("    svid_count   = " + info.svid_count.ToString());
            if (info.svid_count > 0)
            {
                for (int i = 0; i < info.svid_count; i++)
                {
                    // A DshSV is built per id with the equipment id to fetch its name; the id text
                    // goes through DshLib.LeftPad with width 5 before the name.
                    DshSV sv = new DshSV(eqid, (int)info.svid_list[i]);
                    OutLog("      " + i.ToString() + ". " + DshLib.LeftPad(sv.id.ToString(), 5) + "  " + sv.name);
                }
            }
        }

        public static void disp_DshTraceData(int eqid, DshTraceData info)
        {
        }

        public static void disp_a_trace_data(int eqid, DshTraceData info, PrilavelV_Value vinfo, int lvl)
        {
            DshSV sv = new DshSV(vinfo.vid);
            string msg;

            if (vinfo.format != (int)FMT_CODE.FMT_L)
            {
                // VALUE display for this ID
                msg = DshLib.DshPtrToFmtDataString(vinfo.value, vinfo.format, vinfo.size);
                msg = "           sval = " + msg;
                // Each level adds two spaces in front of the fixed prefix, so lvl 2 gives four
                // extra spaces.
                for (int i = 0; i < lvl; i++)
                {
                    msg = "  " + msg;
                }
                OutLog(msg);
            }
            else
            {
                int count = vinfo.count;
                msg = count.ToString();
                msg = "           L-size = " + msg;
                for (int i = 0; i < lvl; i++)
                {
                    msg = "  " + msg;
                }
                OutLog(msg);

                // recursive call if L
                if (count > 0)
                {
                    for (int i = 0; i < count; i++)
                    {
                        // Children are printed depth-first at lvl + 1, with eqid and info passed
                        // on unchanged.
                        disp_a_trace_data(eqid, info, vinfo.v_L_list.list[i], lvl + 1);
                    }
                }
            }
        }
    }
}
