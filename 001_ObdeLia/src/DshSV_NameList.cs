using System;

namespace ObdeLia
{
    /// <summary>
    /// One S1F12 entry.
    /// </summary>
    public class PrilavelSV_Name
    {
        public uint vid;
        public string name;
        public string units;
    }

    public class DshSV_NameList : IDisposable
    {
        public int count = 0;
        public PrilavelSV_Name[] list;

        private bool disposed = false;

        public DshSV_NameList() { new_up(); }
        ~DshSV_NameList() { Dispose(); PrilavelDebug.OutLogN(170, -1); }
        public void Dispose() {
            if (!disposed) {
                count = 0;
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(170, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(170, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(170); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(170, ref nc, ref dc, ref fc); }
    }
}
