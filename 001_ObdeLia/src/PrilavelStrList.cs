using System;

namespace ObdeLia
{
    public class PrilavelStrList : IDisposable
    {
        public int count = 0;
        public string[] list;

        private bool disposed = false;

        public PrilavelStrList() { new_up(); }
        ~PrilavelStrList() { Dispose(); PrilavelDebug.OutLogN(166, -1); }
        public void Dispose() {
            if (!disposed) {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(166, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(166, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(166); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(166, ref nc, ref dc, ref fc); }

        public void clear() {
            count = 0;
            Array.Resize(ref list, 0);
        }

        public void add(string str) {
            Array.Resize(ref list, count + 1);
            list[count++] = str;
        }
    }
}
