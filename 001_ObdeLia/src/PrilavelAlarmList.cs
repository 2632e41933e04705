using System;

namespace ObdeLia
{
    /// <summary>
    /// One S5F6 entry.
    /// </summary>
    public class PrilavelAlarmData
    {
        public int alcd;
        public uint alid;
        public string altx;
    }

    public class PrilavelAlarmList : IDisposable
    {
        public int count = 0;
        public PrilavelAlarmData[] list;

        private bool disposed = false;

        public PrilavelAlarmList() { new_up(); }
        ~PrilavelAlarmList() { Dispose(); PrilavelDebug.OutLogN(3, -1); }
        public void Dispose() {
            if (!disposed) {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(3, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(3, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(3); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(3, ref nc, ref dc, ref fc); }

        public void clear() {
            count = 0;
            Array.Resize(ref list, 0);
        }

        public void add(int alcd, uint alid, string altx) {
            Array.Resize(ref list, count + 1);
            list[count] = new PrilavelAlarmData();
            list[count].alcd = alcd;
            list[count].alid = alid;
            list[count++].altx = altx;
        }
    }
}
