using System;

namespace ObdeLia
{
    /// <summary>
    /// The S2F48 reply: one limit definition per requested variable.
    /// </summary>
    public class DshS2F48LimitRspList : IDisposable
    {
        public int count = 0;
        public DshLimit[] list;

        private bool disposed = false;

        public DshS2F48LimitRspList() { new_up(); }
        ~DshS2F48LimitRspList() { Dispose(); PrilavelDebug.OutLogN(127, -1); }
        public void Dispose() {
            if (!disposed) {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(127, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(127, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(127); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(127, ref nc, ref dc, ref fc); }

        public void clear() {
            for (int i = 0; i < count; i++) list[i].Dispose();
            count = 0;
            Array.Resize(ref list, 0);
        }
    }
}
