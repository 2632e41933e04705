using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public class PrilavelLimitList : IDisposable
    {
        public int count = 0;
        public DshLimit[] list;

        private bool disposed = false;

        public PrilavelLimitList() { new_up(); }
        ~PrilavelLimitList() { Dispose(); PrilavelDebug.OutLogN(30, -1); }
        public void Dispose() {
            if (!disposed) {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(30, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(30, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(30); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(30, ref nc, ref dc, ref fc); }

        public void clear() {
            for (int i = 0; i < count; i++) list[i].Dispose();
            count = 0;
            Array.Resize(ref list, 0);
        }

        /// <summary>
        /// Stores a copy, so the caller keeps and disposes its own object.
        /// </summary>
        public void add_limit(ref DshLimit limit) {
            Array.Resize(ref list, count + 1);
            list[count] = new DshLimit(limit.eqid);
            limit.copy(ref list[count++]);
        }

        /// <summary>
        /// Reads a received S2F45: one DshLimit of equipment eqid per variable.
        /// </summary>
        public int decode(int eqid, ref DshMessage smsg) {
            TLIMIT_LIST info = new TLIMIT_LIST();
            if (dsh_lib.DshDecodeS2F45(ref smsg, ref info) < 0) return -1;
            clear();
            IntPtr[] plist = new IntPtr[info.count];
            if (info.count > 0) Marshal.Copy(info.limit_list, plist, 0, info.count);
            list = new DshLimit[info.count];
            for (; count < info.count; count++) {
                TLIMIT_INFO li = (TLIMIT_INFO)Marshal.PtrToStructure(plist[count], typeof(TLIMIT_INFO));
                list[count] = new DshLimit(eqid);
                list[count].vid = li.vid;
                list[count].setup_info(ref li);
            }
            dsh_lib.DshFreeTLIMIT_LIST(ref info);
            return 0;
        }
    }
}
