/*
 * Logs spool settings and spool replies as lists of streams, each followed by its function numbers
 * in S<stream>F<function> form. The three methods differ in how they find entries: a fixed scan
 * with skips, a count-bound loop, or a count-bound loop that casts each reply entry to
 * PrilavelSpoolUnit.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_spool
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void disp_DshSpool( DshSpool info)
        {
            OutLog("----- DshSpool Class Information -----");

            int i;
            // Indexes 0 to 127 are read whatever info.list holds, so the list needs at least 128
            // slots; null and zero-count slots are skipped without output.
            for (i = 0; i < 128; i++)
            {
                if (info.list[i] == null) continue;
                if (info.list[i].count == 0) continue;

                int stream = info.list[i].stream;
                OutLog("      stream  = S" + info.list[i].stream.ToString());
                OutLog("      f count = " + info.list[i].count.ToString());
                for (int j = 0; j < info.list[i].count; j++)
                {
                    // For stream 6 with func_list {11, 13} this logs 0. S6F11 and 1. S6F13.
                    OutLog("      " + j.ToString()
                            + ". S" + stream.ToString() + "F" + info.list[i].func_list[j].ToString());
                }
                OutLog("");
            }
            OutLog("");
        }

        public static void disp_DshSpoolSend(PrilavelSpoolSend info)
        {
            OutLog("----- DshSpoolSend Class Information -----");

            OutLog("    count   = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                int stream = info.list[i].stream;
                OutLog("      stream  = S" + stream.ToString());
                OutLog("      f count = " + info.list[i].count.ToString());

                for (int j = 0; j < info.list[i].count; j++)
                {
                    OutLog("      " + j.ToString()
                            + ". S" + stream.ToString() + "F" + info.list[i].func_list[j].ToString());
                }

                OutLog("");
            }
            OutLog("");
        }

        public static void disp_DshSpoolRsp(DshSpoolRsp info) 
        {
            OutLog("----- DshSpoolRsp Class Information -----");

            OutLog("    rsack   = " + info.rsack.ToString());

            OutLog("    count   = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                // The stream, count and function list are read through PrilavelSpoolUnit, while
                // strack is read from the entry as declared.
                int stream = ((PrilavelSpoolUnit)info.list[i]).stream;
                OutLog("      stream  = S" + stream.ToString());
                OutLog("      strack  = " + info.list[i].strack.ToString());
                OutLog("      f count = " + ((PrilavelSpoolUnit)info.list[i]).count.ToString());
                for (int j = 0; j < ((PrilavelSpoolUnit)info.list[i]).count; j++)
                {
                    // Reply lines put two spaces instead of a period after the index.
                    OutLog("      " + j.ToString() + "  S" + stream.ToString() + "F" + ((PrilavelSpoolUnit)info.list[i]).func_list[j].ToString());
                }
            }
            OutLog("");
        }
    }
}
