using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// A multi-line terminal display message (S10F5): terminal id and count lines of text.
    /// </summary>
    public class DshTermMultiMsg : IDisposable
    {
        public int tid = 0;
        public int count = 0;
        public string[] list;

        private bool disposed = false;

        public DshTermMultiMsg() { new_up(); }
        ~DshTermMultiMsg() { Dispose(); PrilavelDebug.OutLogN(172, -1); }
        public void Dispose() {
            if (!disposed) {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(172, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(172, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(172); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(172, ref nc, ref dc, ref fc); }

        public void clear() {
            count = 0;
            Array.Resize(ref list, 0);
        }

        public void add(string text) {
            Array.Resize(ref list, count + 1);
            list[count++] = text;
        }

        public void copy(ref DshTermMultiMsg dst) {
            dst.clear();
            dst.tid = tid;
            for (int i = 0; i < count; i++) dst.add(list[i]);
        }

        public int decode(ref DshMessage smsg) {
            TTERMTEXT_INFO info = new TTERMTEXT_INFO();
            int ret = dsh_lib.DshDecodeS10F5(ref smsg, ref info);
            if (ret < 0) return ret;
            clear();
            tid = info.tid;
            if (info.count > 0) {
                IntPtr[] texts = new IntPtr[info.count];
                Marshal.Copy(info.text_list, texts, 0, info.count);
                for (int i = 0; i < info.count; i++) add(Marshal.PtrToStringAnsi(texts[i]));
            }
            dsh_lib.DshFreeTTERMTEXT_INFO(ref info);
            return ret;
        }
    }
}
