/*
 * Keeps parallel lists of lot ids and substrate ids, with count entries in each and the i-th
 * entries forming one pair. add_info grows both arrays by one, clear shrinks them to length zero,
 * and copy replays the pairs into a destination after clearing it. Dispose only clears, and
 * lifecycle events are logged to PrilavelDebug under id 17.
 */
using System;

namespace ObdeLia
{
    public class PrilavelContentMap : IDisposable
    {
        public int count = 0;
        public string[] lotid_list;
        public string[] subst_list;

        private bool disposed = false;

        public PrilavelContentMap()
        {
            this.new_up();
        }

        ~PrilavelContentMap()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(17, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();

                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(17, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(17, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(17);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(17, ref nc, ref dc, ref fc);
        }

        public void clear()
        {
            count = 0;
            Array.Resize<string>(ref lotid_list, count);
            Array.Resize<string>(ref subst_list, count);
        }

        public void add_info(string lotid, string substid)
        {
            // Both arrays are resized before writing so they stay the same length; count is
            // incremented only on the second store, so both writes land at the same position.
            Array.Resize<string>(ref lotid_list, count + 1);
            Array.Resize<string>(ref subst_list, count + 1);
            lotid_list[count] = lotid;
            subst_list[count++] = substid;
        }

        public void copy(ref PrilavelContentMap dst)
        {
            dst.clear();

            for (int i = 0; i < count; ++i)
            {
                dst.add_info(lotid_list[i], subst_list[i]);
            }
        }
    }
}
