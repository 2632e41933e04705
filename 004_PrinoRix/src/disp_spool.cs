/*
 * Logs the stream and function lists of three spool objects, writing each function as
 * S<stream>F<function>; for example, stream 6 with function 11 prints S6F11. The first method
 * walks a fixed 128-slot table and skips empty slots. The other two walk the first count entries
 * of their own list.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_spool
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_DshSpool(ref DshSpool info)
        {
            OutLog("----- DshSpool Class Information -----");

            // The bound is the fixed 128, not a count field, so info.list must have at least 128
            // slots; slots that are null or have a zero count print nothing.
            for (int i = 0; i < 128; i++)
            {
                if (info.list[i] == null) continue;
                if (info.list[i].count == 0) continue;


                int strm = info.list[i].stream;
                OutLog("      stream  = S" + strm.ToString());
                OutLog("      f count = " + info.list[i].count.ToString());
                for (int j = 0; j < info.list[i].count; j++)
                {
                    OutLog("      " + j.ToString() + ". S" + strm.ToString() + "F" + info.list[i].func_list[j].ToString());
                }
                OutLog("");
            }
            OutLog("");
        }

        public static void disp_DshSpoolSend(ref PrilavelSpoolSend info)
        {
            OutLog("----- DshSpoolSend Class Information -----");
            OutLog("    count   = " + info.count.ToString());
            // Every entry below count is dereferenced without a null check, so each one must be
            // set.
            for (int i = 0; i < info.count; i++)
            {
                int strm = info.list[i].stream;
                OutLog("      stream  = S" + strm.ToString());
                OutLog("      f count = " + info.list[i].count.ToString());
                for (int j = 0; j < info.list[i].count; j++)
                {
                    OutLog("      " + j.ToString() + ". S" + strm.ToString() + "F" + info.list[i].func_list[j].ToString());
                }
                OutLog("");
            }
            OutLog("");
        }

        public static void disp_DshSpoolRsp(ref DshSpoolRsp info)
        {
            OutLog("----- DshSpoolRsp Class Information -----");
            OutLog("    rsack   = " + info.rsack.ToString());
            OutLog("    count   = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                // stream, count and func_list are read through a cast to PrilavelSpoolUnit, while
                // strack is read from the entry as typed in the list; no blank line separates
                // entries in this dump.
                int strm = ((PrilavelSpoolUnit)info.list[i]).stream;
                OutLog("      stream  = S" + strm.ToString());
                OutLog("      strack  = " + info.list[i].strack.ToString());
                OutLog("      f count = " + ((PrilavelSpoolUnit)info.list[i]).count.ToString());
                for (int j = 0; j < ((PrilavelSpoolUnit)info.list[i]).count; j++)
                {
                    OutLog("      " + j.ToString() + "  S" + strm.ToString() + "F" + ((PrilavelSpoolUnit)info.list[i]).func_list[j].ToString());
                }
            }
            OutLog("");
        }
    }
}
