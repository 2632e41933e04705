/*
 * Holds an hcack code and a list of PrilavelCpAck entries, each pairing a name with an
 * acknowledgement code. add_ack grows the list by one, clear empties it, and copy rebuilds a
 * destination's list from the names and codes. Lifecycle events are logged to PrilavelDebug under
 * id 58.
 */
using System;

namespace ObdeLia
{
    public class PrilavelRCmdRsp : IDisposable
    {
        public int hcack;
        public int count;
        public PrilavelCpAck[] list;

        private bool disposed = false;
        public PrilavelRCmdRsp()
        {
            this.new_up();
        }
        public PrilavelRCmdRsp(int hcack)
        {
            this.hcack = hcack;
            this.new_up();
        }

        ~PrilavelRCmdRsp()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(58, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                for (int i = 0; i < count; ++i)
                {
                    list[i].Dispose();
                }
                count = 0;
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(58, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(58, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(58);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(58, ref nc, ref dc, ref fc);
        }

        public void clear()
        {
            // clear drops the entries without disposing them, whereas Dispose disposes each one
            // first.
            count = 0;
            Array.Resize<PrilavelCpAck>(ref list, 0);
        }

        public void add_ack(string cp_name, int cp_ack)
        {
            Array.Resize<PrilavelCpAck>(ref list, count + 1);
            list[count] = new PrilavelCpAck(cp_name, cp_ack);
            ++count;
        }
        /// <summary>
        /// copy replaces dst's entries with new PrilavelCpAck objects but leaves dst.hcack
        /// unchanged.
        /// </summary>
        public void copy(ref PrilavelRCmdRsp dst)
        {
            dst.clear();

            for (int i = 0; i < count; ++i)
            {
                dst.add_ack(this.list[i].cp_name, this.list[i].cp_ack);
            }
        }
    }
}
