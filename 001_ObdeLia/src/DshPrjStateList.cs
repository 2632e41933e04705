using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// Process job ids with their states, as parallel lists (reply to S16F19).
    /// </summary>
    public class DshPrjStateList : IDisposable
    {
        public int count = 0;
        public string[] prj_list = new string[0];
        public int[] state_list = new int[0];

        private bool disposed = false;

        public DshPrjStateList() { new_up(); }
        ~DshPrjStateList() { Dispose(); PrilavelDebug.OutLogN(53, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(53, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(53, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(53); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(53, ref nc, ref dc, ref fc); }

        public void clear()
        {
            count = 0;
            Array.Resize(ref prj_list, 0);
            Array.Resize(ref state_list, 0);
        }

        /// <summary>
        /// prjid is a native ANSI string, copied here.
        /// </summary>
        public void add_prj_state(IntPtr prjid, int state)
        {
            Array.Resize(ref prj_list, count + 1);
            Array.Resize(ref state_list, count + 1);
            prj_list[count] = Marshal.PtrToStringAnsi(prjid);
            state_list[count++] = state;
        }
    }
}
