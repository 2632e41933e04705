using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// One S7F27 verification entry.
    /// </summary>
    public class PrilavelPVS
    {
        public int ackc7a;
        public int seqnum;
        public string errw7;
    }

    /// <summary>
    /// Process program verification (S7F27): the program id and its entries.
    /// </summary>
    public class PrilavelPVSList : IDisposable
    {
        public string id = "";
        public int count = 0;
        public PrilavelPVS[] list;

        private bool disposed = false;

        public PrilavelPVSList() { new_up(); }
        public PrilavelPVSList(string id) { this.id = id; new_up(); }
        ~PrilavelPVSList() { Dispose(); PrilavelDebug.OutLogN(56, -1); }
        public void Dispose() {
            if (!disposed) {
                count = 0;
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(56, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(56, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(56); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(56, ref nc, ref dc, ref fc); }

        public void add(int ackc7a, int seqnum, string errw7) {
            Array.Resize(ref list, count + 1);
            list[count] = new PrilavelPVS();
            list[count].ackc7a = ackc7a;
            list[count].seqnum = seqnum;
            list[count++].errw7 = errw7;
        }

        public int decode(ref DshMessage smsg) {
            TPP_PVS_LIST info = new TPP_PVS_LIST();
            int ret = dsh_lib.DshDecodeS7F27(ref smsg, ref info);
            if (ret < 0) return ret;
            id = Marshal.PtrToStringAnsi(info.ppid);
            count = 0;
            for (int i = 0; i < info.err_count; i++) {
                add(Marshal.ReadInt32(info.ackc7a_list, 4 * i), Marshal.ReadInt32(info.seqnum_list, 4 * i),
                    Marshal.PtrToStringAnsi(Marshal.ReadIntPtr(info.errw7_list, IntPtr.Size * i)));
            }
            dsh_lib.DshFreeTPP_PVS_LIST(ref info);
            return ret;
        }
    }
}
