/*
 * Keeps a growable list of integer slot ids, with count giving the number in use. add_info appends
 * by resizing the array by one, clear shrinks it to length zero, and copy replays each id into a
 * destination after clearing it. Dispose only clears, and lifecycle events go to PrilavelDebug
 * under id 157.
 */
using System;

namespace ObdeLia
{
    public class PrilavelSlotMap : IDisposable
    {
        public int count = 0;
        public int[] slotid_list;

        private bool disposed = false;

        public PrilavelSlotMap()
        {
            this.new_up();
        }

        ~PrilavelSlotMap()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(157, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();

                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(157, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(157, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(157);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(157, ref nc, ref dc, ref fc);
        }

        public void clear()
        {
            count = 0;
            Array.Resize<int>(ref slotid_list, 0);
        }

        public void add_info(int slotid)
        {
            Array.Resize<int>(ref slotid_list, count + 1);
            // count is incremented after the store, so the new id lands in the position just
            // added; with count 2 the array grows to 3 and the id goes to index 2.
            slotid_list[count++] = slotid;
        }

        public void copy(ref PrilavelSlotMap dst)
        {
            dst.clear();

            for (int i = 0; i < count; ++i)
            {
                dst.add_info(slotid_list[i]);
            }
        }
    }
}
