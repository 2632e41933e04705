using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// Process jobs of an S16F15 multi-create request.
    /// </summary>
    public class DshMultiPrj : IDisposable
    {
        public int eqid = 0;
        public int count = 0;
        public DshPrj[] list = new DshPrj[0];

        private bool disposed = false;

        public DshMultiPrj(int eqid) { this.eqid = eqid; new_up(); }
        ~DshMultiPrj() { Dispose(); PrilavelDebug.OutLogN(36, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(36, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(36, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(36); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(36, ref nc, ref dc, ref fc); }

        private void clear()
        {
            for (int i = 0; i < count; i++) list[i].Dispose();
            count = 0;
            list = new DshPrj[0];
        }

        /// <summary>
        /// Returns 0 on success and -1 when the engine cannot decode the message.
        /// </summary>
        public int decode(ref DshMessage smsg)
        {
            clear();
            TPRJ_LIST tlist = new TPRJ_LIST();
            if (dsh_lib.DshDecodeS16F15(ref smsg, ref tlist) < 0) return -1;
            IntPtr[] ptr = new IntPtr[tlist.prj_count];
            if (tlist.prj_count > 0) Marshal.Copy(tlist.prj_list, ptr, 0, tlist.prj_count);
            list = new DshPrj[tlist.prj_count];
            foreach (IntPtr p in ptr)
            {
                TPRJ_INFO info = (TPRJ_INFO)Marshal.PtrToStructure(p, typeof(TPRJ_INFO));
                DshPrj prj = new DshPrj(eqid);
                prj.setup_info(ref info);
                list[count++] = prj;
            }
            dsh_lib.DshFreeTPRJ_LIST(ref tlist);
            return 0;
        }
    }
}
