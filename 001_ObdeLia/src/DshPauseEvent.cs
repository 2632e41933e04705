using System;

namespace ObdeLia
{
    /// <summary>
    /// Pause events of a control job.
    /// </summary>
    public class DshPauseEvent : IDisposable
    {
        public int count = 0;
        public uint[] ceid_list = new uint[0];

        private bool disposed = false;

        public DshPauseEvent() { new_up(); }
        ~DshPauseEvent() { Dispose(); PrilavelDebug.OutLogN(42, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(42, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(42, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(42); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(42, ref nc, ref dc, ref fc); }
    }
}
