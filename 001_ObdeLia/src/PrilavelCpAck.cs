/*
 * Pairs a name with an acknowledgement code, as built by PrilavelRCmdRsp.add_ack; the constructor,
 * Dispose and the finalizer log to PrilavelDebug under id 19.
 */
using System;

namespace ObdeLia
{
    public class PrilavelCpAck : IDisposable
    {
        public string cp_name;
        public int cp_ack;

        private bool disposed = false;

        public PrilavelCpAck(string name, int cp_ack)
        {
            this.cp_name = name;
            this.cp_ack = cp_ack;
            this.new_up();
        }

        ~PrilavelCpAck()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(19, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                // Blanking the name is the only cleanup done, and cp_ack keeps its value.
                this.cp_name = "";

                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(19, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(19, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(19);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(19, ref nc, ref dc, ref fc);
        }
    }
}
