/*
 * Writes a reticle information record to the log, one labelled line per field, with the text
 * fields read from native ANSI string pointers and the counts and statuses printed as numbers.
 */
using System.Runtime.InteropServices;
using ObdeLia;

namespace PrinoRix
{
    class disp_rtc_info
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void disp_TRTC_INFO(TRTC_INFO info)
        {
            OutLog(" ----- Reticle Information --------");
            // PtrToStringAnsi returns null for a zero pointer, and concatenation turns that into
            // an empty value after the label.
            OutLog("    rtcid              = " + Marshal.PtrToStringAnsi(info.rtcid));
            OutLog("    exposure count     = " + info.expo_count.ToString());
            OutLog("    quaification times = " + info.q_time.ToString());
            OutLog("    Id  status         = " + info.id_status.ToString());
            OutLog("    allocation status  = " + info.alloc_status.ToString());
            OutLog("    location id        = " + Marshal.PtrToStringAnsi(info.location));
            OutLog("    reticle type       = " + Marshal.PtrToStringAnsi(info.rtc_type));
        }
    }
}
