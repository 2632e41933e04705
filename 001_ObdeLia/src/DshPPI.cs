using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// A process program load inquire (S7F1): the program id and its length.
    /// </summary>
    public class DshPPI : IDisposable
    {
        public string id = "";
        public uint length = 0;

        private bool disposed = false;

        public DshPPI() { new_up(); }
        ~DshPPI() { Dispose(); PrilavelDebug.OutLogN(49, -1); }
        public void Dispose() {
            if (!disposed) {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(49, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(49, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(49); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(49, ref nc, ref dc, ref fc); }

        public int decode(ref DshMessage smsg) {
            TPPINQ_INFO info = new TPPINQ_INFO();
            int ret = dsh_lib.DshDecodeS7F1(ref smsg, ref info);
            if (ret < 0) return ret;
            id = Marshal.PtrToStringAnsi(info.ppid);
            length = info.length;
            dsh_lib.DshFreePpInqInfo(ref info);
            return ret;
        }
    }
}
