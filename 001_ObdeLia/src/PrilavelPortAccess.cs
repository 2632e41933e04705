using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// A port access mode change (S3F27): the mode and the ports it applies to.
    /// </summary>
    public class PrilavelPortAccess : IDisposable
    {
        public int eqid = 0;
        public int mode = 0;
        public int count = 0;
        public int[] port_list;

        private bool disposed = false;

        public PrilavelPortAccess() { new_up(); }
        public PrilavelPortAccess(int eqid, int mode) { this.eqid = eqid; this.mode = mode; new_up(); }
        ~PrilavelPortAccess() { Dispose(); PrilavelDebug.OutLogN(43, -1); }
        public void Dispose() {
            if (!disposed) {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(43, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(43, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(43); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(43, ref nc, ref dc, ref fc); }

        public void add_port(int ptn) {
            Array.Resize(ref port_list, count + 1);
            port_list[count++] = ptn;
        }

        public void copy(ref PrilavelPortAccess dst) {
            dst.eqid = eqid;
            dst.mode = mode;
            dst.count = 0;
            for (int i = 0; i < count; i++) dst.add_port(port_list[i]);
        }

        public int decode(ref DshMessage smsg) {
            TACCESS_INFO info = new TACCESS_INFO();
            int ret = dsh_lib.DshDecodeS3F27(ref smsg, ref info);
            if (ret < 0) return ret;
            mode = info.accessmode;
            count = info.port_count;
            port_list = new int[count];
            if (count > 0) Marshal.Copy(info.port_list, port_list, 0, count);
            dsh_lib.DshFreeTACCESS_INFO(ref info);
            return ret;
        }
    }
}
