using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// Process job ids of an S16F17 dequeue request.
    /// </summary>
    public class DshPrjIdList : IDisposable
    {
        public int count = 0;
        public string[] list = new string[0];

        private bool disposed = false;

        public DshPrjIdList() { new_up(); }
        ~DshPrjIdList() { Dispose(); PrilavelDebug.OutLogN(52, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(52, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(52, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(52); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(52, ref nc, ref dc, ref fc); }

        /// <summary>
        /// Reading gives "", so prjid = prjid + id appends id.
        /// </summary>
        public string prjid
        {
            get { return ""; }
            set { add(value); }
        }

        private void clear()
        {
            count = 0;
            Array.Resize(ref list, 0);
        }

        private void add(string prjid)
        {
            Array.Resize(ref list, count + 1);
            list[count++] = prjid;
        }

        /// <summary>
        /// Returns 0 on success and -1 when the engine cannot decode the message.
        /// </summary>
        public int decode(ref DshMessage smsg)
        {
            clear();
            TPRJ_DEQ_INFO info = new TPRJ_DEQ_INFO();
            if (dsh_lib.DshDecodeS16F17(ref smsg, ref info) < 0) return -1;
            if (info.prj_count > 0)
            {
                IntPtr[] ptr = new IntPtr[info.prj_count];
                Marshal.Copy(info.prj_list, ptr, 0, info.prj_count);
                for (int i = 0; i < info.prj_count; i++) add(Marshal.PtrToStringAnsi(ptr[i]));
            }
            dsh_lib.DshFreeTPRJ_DEQ_INFO(ref info);
            return 0;
        }
    }
}
