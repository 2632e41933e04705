/*
 * Logs one native reticle record through DshLog.log. String fields arrive as pointers and are read
 * with Marshal.PtrToStringAnsi, counts and status codes are printed as numbers, and no blank line
 * follows.
 */
using ObdeLia;
using System.Runtime.InteropServices;

namespace PrinoRix
{
    class disp_rtc_info
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_TRTC_INFO(ref TRTC_INFO info)
        {
            OutLog(" ----- Reticle Information --------");
            // A zero pointer gives null here, which prints as empty text.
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
