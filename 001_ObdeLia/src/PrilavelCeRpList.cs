/*
 * Keeps one ceid with a growing list of report ids, where count is the number stored in rp_list.
 * add_rpid grows the array by one for each id, clear empties it, and Dispose calls clear once and
 * logs under this class's trace id.
 */
using System;

namespace ObdeLia
{
//--------------------------------------------------------------------
//  PrilavelCeRpList
//--------------------------------------------------------------------

    public class PrilavelCeRpList : IDisposable
    {
        public uint   ceid;
        public int    count;
        public uint[] rp_list;

        private bool disposed = false;

        public PrilavelCeRpList() {
            count = 0;
            new_up();
        }

        public PrilavelCeRpList(uint ceid) {
            this.ceid = ceid;
            count = 0;
            new_up();
        }

        ~PrilavelCeRpList() {
            Dispose();
            PrilavelDebug.OutLogN(11, -1);
        }

        public void Dispose() {
            if (!disposed) {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(11, 0);
            }
        }

        private void new_up() {
            PrilavelDebug.OutLogN(11, 1);
        }

        public static void reset_count() {
            PrilavelDebug.reset_trace_count(11);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
            return PrilavelDebug.get_trace_count(11, ref nc, ref dc, ref fc);
        }


        public void set_ceid(uint ceid) {
            this.ceid = ceid;
        }

        public void clear() {
            count = 0;
            // Resizing to 0 leaves an empty array, not null.
            Array.Resize<uint> (ref rp_list, 0);
        }

        public void add_rpid(uint rpid) {
            // The array grows by exactly one per call; e.g. three calls give lengths 1, 2 and 3,
            // and count ends at 3.
            Array.Resize<uint> (ref rp_list, count+1);
            rp_list[count++] = rpid;
        }
    }

}
