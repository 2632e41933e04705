using System;

namespace ObdeLia
{
    public class PrilavelLimitRspList : IDisposable
    {
        public int vlaack = 0;
        public int count = 0;
        public PrilavelLimitRsp[] list;

        private bool disposed = false;

        public PrilavelLimitRspList() { new_up(); }
        ~PrilavelLimitRspList() { Dispose(); PrilavelDebug.OutLogN(32, -1); }
        public void Dispose() {
            if (!disposed) {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(32, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(32, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(32); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(32, ref nc, ref dc, ref fc); }

        /// <summary>
        /// Drops the entries; vlaack is kept.
        /// </summary>
        public void clear() {
            for (int i = 0; i < count; i++) list[i].Dispose();
            count = 0;
            Array.Resize(ref list, 0);
        }

        public void add_limit_rsp(ref PrilavelLimitRsp rsp) {
            Array.Resize(ref list, count + 1);
            list[count++] = rsp;
        }
    }
}
