/*
 * Sends S2F31 through prilavel_api.GemSendS2F31 with the stored date_time for eqid, either with a
 * completion callback or without one. send_s2f31 packs the caller's callback and upara into an
 * unmanaged block that goes through the native call as its last argument. The static
 * callback_S2F31 unpacks the block, calls the caller's callback and frees it. If GemSendS2F31
 * returns a negative value, send_s2f31 frees the block at once instead. Lifetime events log under
 * id 116.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public class PrilavelS2F31Send : System.IDisposable
    {
        /// <summary>
        /// Stays null unless a constructor or set_info sets it; every send passes its current
        /// value.
        /// </summary>
        public string date_time;
        public int eqid = 0;
        private bool disposed = false;

        public struct TS2F31_attr_save
        {
            public UInt32		upara;
            public PrilavelCallback.callback_s2f31 callback;
        };

        public PrilavelS2F31Send()
        {
            new_up();
        }
        public PrilavelS2F31Send(string dtime)
        {
            date_time = dtime;
            new_up();
        }
        public PrilavelS2F31Send(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }
        public PrilavelS2F31Send(int eqid, string dtime)
        {
            this.eqid = eqid;
            date_time = dtime;
            new_up();
        }

        ~PrilavelS2F31Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(116, -1);
        }

        public void Dispose()
        {
            if (!(this.disposed))
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(116, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(116, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(116);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(
            116, ref nc, ref dc, ref fc);
        }

        public void set_info(string dtime)
        {
            date_time = dtime;
        }

        public int send(ref int tiack, PrilavelCallback.callback_s2f31 callback, uint upara)
        {
            return send_s2f31(ref tiack, callback, upara);
        }

        public int send_s2f31(ref int tiack, PrilavelCallback.callback_s2f31 callback, uint upara)
        {
            TS2F31_attr_save save = new TS2F31_attr_save();
            save.callback = callback;
            save.upara = upara;
            // The block holds the struct followed by one pointer-sized slot at offset SizeOf(save)
            // for the handle from DshLib.save_attr. For example, if SizeOf(save) is 16, 24 bytes
            // are allocated and the handle sits at offset 16.
            IntPtr ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(save) + IntPtr.Size);
            Marshal.StructureToPtr(save, ptr, false);
            Marshal.WriteIntPtr(ptr, Marshal.SizeOf(save), DshLib.save_attr(save.callback));
            int rtn = prilavel_api.GemSendS2F31(this.eqid, this.date_time, ref tiack, cback_s2f31, ptr);
            // On a negative result the handle and the block are released here; otherwise
            // callback_S2F31 releases them.
            if (rtn < 0) { DshLib.free_attr(Marshal.ReadIntPtr(ptr, Marshal.SizeOf(save))); Marshal.FreeCoTaskMem(ptr); }
            return rtn;
        }

        /// <summary>
        /// Kept in a static field, so the delegate handed to native code stays reachable for as
        /// long as the class is loaded.
        /// </summary>
        private static prilavel_api.CallbackS2F31Ptr cback_s2f31 = new prilavel_api.CallbackS2F31Ptr(callback_S2F31);
        private static int callback_S2F31(int eqid, int end_status, ref int tiack, IntPtr save_ptr)
        {
            TS2F31_attr_save save = (TS2F31_attr_save)Marshal.PtrToStructure(save_ptr, typeof(TS2F31_attr_save));
            save.callback(eqid, end_status, ref tiack, save.upara);
            // The handle is read from the same offset send_s2f31 wrote it to, after the caller's
            // callback has returned; then the block itself is freed.
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS2F31_attr_save))));
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }

        public int send_wait(ref int tiack)
        {
            // With no callback and IntPtr.Zero, no block is allocated, so nothing needs freeing
            // whatever GemSendS2F31 returns.
            int rtn = prilavel_api.GemSendS2F31(this.eqid, this.date_time, ref tiack, null, IntPtr.Zero);
            return rtn;
        }
    }
}
