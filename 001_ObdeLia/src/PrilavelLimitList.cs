using System;

namespace ObdeLia
{
    public class PrilavelLimitList : IDisposable
    {
        public int count = 0;
        public DshLimit[] list;

        private bool disposed = false;

        public PrilavelLimitList() { new_up(); }
        ~PrilavelLimitList() { Dispose(); PrilavelDebug.OutLogN(30, -1); }
        public void Dispose() {
            if (!disposed) {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(30, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(30, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(30); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(30, ref nc, ref dc, ref fc); }

        public void clear() {
            for (int i = 0; i < count; i++) list[i].Dispose();
            count = 0;
            Array.Resize(ref list, 0);
        }

        /// <summary>
        /// Stores a copy, so the caller keeps and disposes its own object.
        /// </summary>
        public void add_limit(ref DshLimit limit) {
            Array.Resize(ref list, count + 1);
            list[count] = new DshLimit(limit.eqid);
            limit.copy(ref list[count++]);
        }
    }
}
