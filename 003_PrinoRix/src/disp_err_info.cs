/*
 * Logs one TERR_INFO error entry, turning its native error-text pointer into a string.
 */
using System.Runtime.InteropServices;
using ObdeLia;

namespace PrinoRix
{
    class disp_err_info
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        static public void disp_TERR_INFO(int i, ref ObdeLia.TERR_INFO info)
        {
            // Shifts the zero-based index so the first entry is numbered 1.
            i++;
            string errtext = Marshal.PtrToStringAnsi(info.errtext);
            OutLog ("    " + i.ToString() + ". errcode = " + info.errcode.ToString());
            OutLog ("       errtext = " + errtext);
        }
    }
}
