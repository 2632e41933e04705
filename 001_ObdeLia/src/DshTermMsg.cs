using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// A terminal display message (S10F1 / S10F3): terminal id and one line of text.
    /// </summary>
    public class DshTermMsg : IDisposable
    {
        public int tid = 0;
        public string text = "";

        private bool disposed = false;

        public DshTermMsg() { new_up(); }
        public DshTermMsg(int tid, string text) { set_info(tid, text); new_up(); }
        ~DshTermMsg() { Dispose(); PrilavelDebug.OutLogN(171, -1); }
        public void Dispose() {
            if (!disposed) {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(171, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(171, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(171); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(171, ref nc, ref dc, ref fc); }

        public void set_info(int tid, string text) {
            this.tid = tid;
            this.text = text;
        }

        /// <summary>
        /// Reads a received S10F1 or S10F3 (by the message's function) into tid and text.
        /// </summary>
        public int decode(ref DshMessage smsg) {
            IntPtr buff = Marshal.AllocCoTaskMem(0x10000);
            int ret;
            if (smsg.function == 3) ret = dsh_lib.DshDecodeS10F3(ref smsg, ref tid, buff);
            else ret = dsh_lib.DshDecodeS10F1(ref smsg, ref tid, buff);
            if (ret == 0) text = Marshal.PtrToStringAnsi(buff);
            Marshal.FreeCoTaskMem(buff);
            return ret;
        }
    }
}
