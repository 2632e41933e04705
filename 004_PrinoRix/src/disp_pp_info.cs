/*
 * Logs process-program records through DshLog.log: an id with its body, an id with a length, a
 * string list, a list of ack results per entry, and a native TPP_INFO whose string fields are
 * pointers. System.Runtime.InteropServices is used only for that last record, where
 * Marshal.PtrToStringAnsi reads each pointer as ANSI text.
 */
using ObdeLia;
using System.Runtime.InteropServices;

namespace PrinoRix
{
    class disp_pp_info
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_DshPP(ref ProcessProgram info)
        {
            OutLog("----- DshPP Class Infromation -----");
            OutLog("    ppid    = " + info.ppid);
            OutLog("    ppbody  = " + info.ppbody);
            OutLog("");
        }
        public static void disp_DshPPI(ref DshPPI info)
        {
            OutLog("----- DshPPI Class Information -----");
            OutLog("    ppid   = " + info.id);
            // Only the id and the length are written; this record's output contains no body.
            OutLog("    length = " + info.length.ToString());
            OutLog("");
        }
        public static void disp_DshStrList(ref PrilavelStrList info)
        {
            OutLog("----- DshStrList Class Infromation -----");
            OutLog("    count   = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                OutLog("      " + i.ToString() + ". " + info.list[i]);
            }
            OutLog("");
        }
        public static void disp_DshPVSList(ref PrilavelPVSList list)
        {
            OutLog("----- DshPSVList Class Infromation -----");
            OutLog("    ppid    = " + list.id);
            OutLog("    count   = " + list.count.ToString());
            for (int i = 0; i < list.count; i++)
            {
                // Each entry is printed as its ackc7a code, seqnum and errw7 text, numbered from
                // zero.
                OutLog("      " + i.ToString() + ". ackc7a = " + list.list[i].ackc7a.ToString());
                OutLog("         seqnum = " + list.list[i].seqnum.ToString());
                OutLog("         errw7  = " + list.list[i].errw7);
            }
            OutLog("");
        }
        public static void disp_TPP_INFO(ref TPP_INFO info)
        {
            OutLog("----- PP Information -----");
            // A zero pointer makes PtrToStringAnsi return null, which concatenates as empty text;
            // unlike the other methods here, this one writes no trailing blank line.
            string sppid = Marshal.PtrToStringAnsi(info.ppid);
            OutLog("   ppid   = " + sppid);
            string sppbody = Marshal.PtrToStringAnsi(info.ppbody);
            OutLog("   ppbody = " + sppbody);
        }
    }
}
