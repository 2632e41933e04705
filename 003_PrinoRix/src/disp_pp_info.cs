/*
 * Logs process-program data: a program with its body, a program ID with its length, a string list,
 * and a list of acknowledge entries. It also logs a TPP_INFO whose ID and body are native string
 * pointers. Each method prints one block; all except disp_TPP_INFO close it with a blank line.
 */
using System.Runtime.InteropServices;
using ObdeLia;

namespace PrinoRix
{
    class disp_pp_info
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        static public void disp_DshPP(ProcessProgram info)
        {
            OutLog("----- DshPP Class Infromation -----");
            OutLog("    ppid    = " + info.ppid);
            OutLog("    ppbody  = " + info.ppbody);
            OutLog("");
        }

        static public void disp_DshPPI(DshPPI info)
        {
            OutLog("----- DshPPI Class Information -----");
            OutLog("    ppid   = " + info.id);
            OutLog("    length = " + info.length.ToString());
            OutLog("");
        }

        /// <summary>
        /// Prints each string in list, numbered from 0, up to count.
        /// </summary>
        static public void disp_DshStrList(PrilavelStrList info)
        {
            OutLog("----- DshStrList Class Infromation -----");
            OutLog("    count   = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                OutLog("      " + i.ToString() + ". " + info.list[i]);
            }
            OutLog("");
        }
        
        /// <summary>
        /// Each entry shows ackc7a, seqnum and errw7 for the program named by id.
        /// </summary>
        static public void disp_DshPVSList(PrilavelPVSList list)
        {
            OutLog("----- DshPSVList Class Infromation -----");
            OutLog("    ppid    = " + list.id);
            OutLog("    count   = " + list.count.ToString());
            for (int i = 0; i < list.count; i++)
            {
                OutLog("      " + i.ToString() + ". ackc7a = " + list.list[i].ackc7a.ToString());
                OutLog("         seqnum = " + list.list[i].seqnum.ToString());
                OutLog("         errw7  = " + list.list[i].errw7 );
            }
            OutLog("");
        }
        
        
        /// <summary>
        /// The fields here are native pointers, so they are turned into strings before being
        /// logged.
        /// </summary>
        static public void disp_TPP_INFO(ObdeLia.TPP_INFO info)
        {
            OutLog("----- PP Information -----");
            // Marshal.PtrToStringAnsi copies the ANSI string the pointer refers to. A zero pointer
            // gives null, which joins into the line as empty text.
            string ppid = Marshal.PtrToStringAnsi(info.ppid);
            OutLog("   ppid   = " + ppid);
            string ppbody = Marshal.PtrToStringAnsi(info.ppbody);
            OutLog("   ppbody = " + ppbody);
        }
    }
}
