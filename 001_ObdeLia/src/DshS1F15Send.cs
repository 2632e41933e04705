using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public class DshS1F15Send : IDisposable
    {
        /// <summary>
        /// Static so the delegate stays alive for pending replies.
        /// </summary>
        private static prilavel_api.CallbackS1F15Ptr cback_s1f15 = new prilavel_api.CallbackS1F15Ptr(callback_S1F15);

        public struct TS1F15_attr_save
        {
            public UInt32 upara;
            public PrilavelCallback.callback_s1f15 callback;
        }

        public int eqid = 0;
        private bool disposed = false;

        public DshS1F15Send(int eqid) { this.eqid = eqid; new_up(); }
        ~DshS1F15Send() { Dispose(); PrilavelDebug.OutLogN(106, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(106, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(106, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(106); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(106, ref nc, ref dc, ref fc); }

        public int send_s1f15(ref int oflack, PrilavelCallback.callback_s1f15 callback, UInt32 upara)
        {
            TS1F15_attr_save attr_save = new TS1F15_attr_save();
            attr_save.callback = callback;
            attr_save.upara = upara;
            IntPtr attr_ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(attr_save));
            Marshal.StructureToPtr(attr_save, attr_ptr, false);

            int ret = prilavel_api.GemSendS1F15(eqid, ref oflack, cback_s1f15, attr_ptr);
            // On success callback_S1F15 frees attr_ptr.
            if (ret < 0) Marshal.FreeCoTaskMem(attr_ptr);
            return ret;
        }

        private static int callback_S1F15(int eqid, int end_status, ref int ack, IntPtr save_ptr)
        {
            TS1F15_attr_save attr_save = (TS1F15_attr_save)Marshal.PtrToStructure(save_ptr, typeof(TS1F15_attr_save));
            attr_save.callback(eqid, end_status, ref ack, attr_save.upara);
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }
    }
}
