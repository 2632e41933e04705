using System;

namespace ObdeLia
{
    /// <summary>
    /// One S2F46 entry: the ack of a variable and the acks of its limit ids.
    /// </summary>
    public class PrilavelLimitRsp : IDisposable
    {
        public uint vid;
        public int lvack;
        public int count = 0;
        public int[] limit_id;
        public int[] limitack;

        private bool disposed = false;

        public PrilavelLimitRsp(uint vid, int lvack) { this.vid = vid; this.lvack = lvack; new_up(); }
        ~PrilavelLimitRsp() { Dispose(); PrilavelDebug.OutLogN(31, -1); }
        public void Dispose() {
            if (!disposed) {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(31, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(31, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(31); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(31, ref nc, ref dc, ref fc); }

        public void add_id_ack(int id, int ack) {
            Array.Resize(ref limit_id, count + 1);
            Array.Resize(ref limitack, count + 1);
            limit_id[count] = id;
            limitack[count++] = ack;
        }
    }
}
