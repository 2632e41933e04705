using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public class DshS1F17Send : IDisposable
    {
        /// <summary>
        /// Static so the delegate stays alive for pending replies.
        /// </summary>
        private static prilavel_api.CallbackS1F17Ptr cback_s1f17 = new prilavel_api.CallbackS1F17Ptr(callback_S1F17);

        public struct TS1F17_attr_save
        {
            public UInt32 upara;
            public PrilavelCallback.callback_s1f17 callback;
        }

        public int eqid = 0;
        private bool disposed = false;

        public DshS1F17Send(int eqid) { this.eqid = eqid; new_up(); }
        ~DshS1F17Send() { Dispose(); PrilavelDebug.OutLogN(108, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(108, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(108, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(108); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(108, ref nc, ref dc, ref fc); }

        public int send_s1f17(ref int onlack, PrilavelCallback.callback_s1f17 callback, UInt32 upara)
        {
            TS1F17_attr_save attr_save = new TS1F17_attr_save();
            attr_save.callback = callback;
            attr_save.upara = upara;
            IntPtr attr_ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(attr_save));
            Marshal.StructureToPtr(attr_save, attr_ptr, false);

            int ret = prilavel_api.GemSendS1F17(eqid, ref onlack, cback_s1f17, attr_ptr);
            // On success callback_S1F17 frees attr_ptr.
            if (ret < 0) Marshal.FreeCoTaskMem(attr_ptr);
            return ret;
        }

        private static int callback_S1F17(int eqid, int end_status, ref int ack, IntPtr save_ptr)
        {
            TS1F17_attr_save attr_save = (TS1F17_attr_save)Marshal.PtrToStructure(save_ptr, typeof(TS1F17_attr_save));
            attr_save.callback(eqid, end_status, ref ack, attr_save.upara);
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }
    }
}
