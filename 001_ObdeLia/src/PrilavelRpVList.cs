/*
 * Keeps one report id with a growing list of variable ids, where count is the number stored in
 * v_list. add_vid grows the array by one for each id, clear empties it, and Dispose calls clear
 * once and logs under this class's trace id.
 */
using System;

namespace ObdeLia
{
//--------------------------------------------------------------------
//  PrilavelRpVList : Report & Variable List
//--------------------------------------------------------------------

    public class PrilavelRpVList : IDisposable
    {
        public uint   rpid;
        public uint[] v_list;
        public int    count;

        private bool disposed = false;

        public PrilavelRpVList() {
            count = 0;
            new_up();
        }

        public PrilavelRpVList(uint rpid) {
            this.rpid = rpid;
            count = 0;
            new_up();
        }

        ~PrilavelRpVList() {
            Dispose();
            PrilavelDebug.OutLogN(67, -1);
        }

        public void Dispose() {
            if (!disposed) {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(67, 0);
            }
        }

        private void new_up() {
            PrilavelDebug.OutLogN(67, 1);
        }

        public static void reset_count() {
            PrilavelDebug.reset_trace_count(67);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
            return PrilavelDebug.get_trace_count(67, ref nc, ref dc, ref fc);
        }


        public void set_rpid(uint rpid) {
            this.rpid = rpid;
        }

        public void clear() {
            count = 0;
            // Resizing to 0 leaves an empty array, not null.
            Array.Resize<uint> (ref v_list, 0);
        }

        public void add_vid(uint vid) {
            // The array grows by exactly one per call; e.g. after two calls v_list has length 2
            // and count is 2.
            Array.Resize<uint> (ref v_list, count+1);
            v_list[count++] = vid;
        }
    }

}
