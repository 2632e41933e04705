using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// Process job command of S16F5: job id, command name and its parameters.
    /// </summary>
    public class DshPrjCmd : IDisposable
    {
        public string prjid = "";
        public string cmd = "";
        public int count = 0;
        public DshObjPara[] list = new DshObjPara[0];

        private bool disposed = false;

        public DshPrjCmd() { new_up(); }
        ~DshPrjCmd() { Dispose(); PrilavelDebug.OutLogN(51, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(51, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(51, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(51); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(51, ref nc, ref dc, ref fc); }

        private void clear()
        {
            for (int i = 0; i < count; i++) list[i].Dispose();
            count = 0;
            list = new DshObjPara[0];
        }

        /// <summary>
        /// Returns 0 on success and -1 when the engine cannot decode the message.
        /// </summary>
        public int decode(ref DshMessage smsg)
        {
            clear();
            TPRJ_CMD_INFO info = new TPRJ_CMD_INFO();
            if (dsh_lib.DshDecodeS16F5(ref smsg, ref info) < 0) return -1;
            prjid = Marshal.PtrToStringAnsi(info.prjobid) ?? "";
            cmd = Marshal.PtrToStringAnsi(info.cmd) ?? "";
            IntPtr[] ptr = new IntPtr[info.cp_count];
            if (info.cp_count > 0) Marshal.Copy(info.cp_list, ptr, 0, info.cp_count);
            list = new DshObjPara[info.cp_count];
            foreach (IntPtr p in ptr)
            {
                TRCMD_PARA para = (TRCMD_PARA)Marshal.PtrToStructure(p, typeof(TRCMD_PARA));
                list[count++] = new DshObjPara(Marshal.PtrToStringAnsi(para.cpname), para.cpval_fmt, para.cpval_size, para.cpval);
            }
            dsh_lib.DshFreeTPRJ_CMD_INFO(ref info);
            return 0;
        }
    }
}
