using System;
using System.Windows.Forms;

using PrinoRix;

namespace PrinoRix
{
    public class wp_func
    {
        /// <summary>
        /// Polls the queue every 10 ms until a message arrives or abort_flag turns non-zero.
        /// Returns -1 on abort. Otherwise it fills wp_info and returns 0.
        /// </summary>
        public static int wait_msg(ref int abort_flag, ref DshList msg_queue, ref DshWpInfo.DSH_WP_MSG wp_info)
        {
            IntPtr msg = new IntPtr();
            
            while (abort_flag == 0)
            {
                msg = msg_queue.get();
                if (msg != IntPtr.Zero)
                {
                    break;
                }
                System.Threading.Thread.Sleep(10);
            }
            // -1 only when no message was taken, so one taken just as abort is set is still
            // returned and freed.
            if (msg == IntPtr.Zero)  return (-1);

            wp_info = (DshWpInfo.DSH_WP_MSG)System.Runtime.InteropServices.Marshal.PtrToStructure(
                                            msg, typeof(DshWpInfo.DSH_WP_MSG));
            
            // The structure has already been copied into wp_info, so the unmanaged block from
            // send_wp_msg can be freed here.
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(msg); 
            
            return(0);
        }        
    }
}
