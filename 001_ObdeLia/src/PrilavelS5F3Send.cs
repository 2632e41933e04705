/*
 * Sends a stream 5, function 3 message for one equipment id through prilavel_api.GemSendS5F3 and
 * hands back the reply code in ackc5. The alid, aled and all_flag fields, set by set_info, are
 * read on every send. The asynchronous send packs the user callback and upara into an unmanaged
 * block that the static callback_s5f3 reads, uses and frees. send_wait skips the callback and
 * returns the native result directly. Unlike the alarm notify class, no enabled check is made
 * before sending.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /////////////////////////////////////////////////////////
    //  DSHAX_S5F3_SEND
    /////////////////////////////////////////////////////////
    /// <summary>
    /// The C# version of DSHAX_S5F3_SEND.
    /// </summary>
    public class PrilavelS5F3Send : IDisposable
    {
        /// <summary>
        /// Stored at the start of the unmanaged save block, followed by a pointer-sized slot
        /// holding DshLib.save_attr for the callback.
        /// </summary>
        public struct TS5F3_attr_save
        {
            public UInt32 upara;
            public PrilavelCallback.callback_s5f3 callback;
        }

        //  attribute
        public UInt32 alid;
        public int eqid = 0;
        /// <summary>
        /// aled and all_flag default to 0 and are passed unchanged to GemSendS5F3.
        /// </summary>
        public int aled = 0;
        public int all_flag = 0;

        private bool disposed = false;

        public PrilavelS5F3Send()
        {
            new_up();
        }

        public PrilavelS5F3Send(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        ~PrilavelS5F3Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(140, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(140, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(140, 1);
        }

        static public void reset_count()
        {
            PrilavelDebug.reset_trace_count(140);
        }

        static public int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(140, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Sets all three fields read by send, send_s5f3 and the one-argument send_wait.
        /// </summary>
        public void set_info(UInt32 alid, int aled, int all_flag)
        {
            this.alid = alid;
            this.aled = aled;
            this.all_flag = all_flag;
        }

        public int send(ref int ackc5, PrilavelCallback.callback_s5f3 callback, UInt32 upara)
        {
            return send_s5f3(ref ackc5, callback, upara);
        }

        /// <summary>
        /// ackc5 is passed by reference straight to the native call.
        /// </summary>
        public int send_s5f3(ref int ackc5, PrilavelCallback.callback_s5f3 callback, UInt32 upara)
        {
            TS5F3_attr_save save = new TS5F3_attr_save();
            save.callback = callback;
            save.upara = upara;
            // Allocates the struct size plus one IntPtr; ownership passes to callback_s5f3 unless
            // the call fails.
            IntPtr saveptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(save) + IntPtr.Size);
            Marshal.StructureToPtr(save, saveptr, false);
            Marshal.WriteIntPtr(saveptr, Marshal.SizeOf(save), DshLib.save_attr(save.callback));

            int rt = prilavel_api.GemSendS5F3(this.eqid, this.alid,
                this.aled, this.all_flag, ref ackc5, cback_s5f3, saveptr);

            // A negative result means no callback will run, so the save_attr entry and the block
            // are freed here.
            if (rt < 0) { DshLib.free_attr(Marshal.ReadIntPtr(saveptr, Marshal.SizeOf(save))); Marshal.FreeCoTaskMem(saveptr); }
            return rt;
        }


        /// <summary>
        /// Keeps the delegate handed to native code referenced through a static field.
        /// </summary>
        private static prilavel_api.CallbackS5F3Ptr cback_s5f3 = new prilavel_api.CallbackS5F3Ptr(callback_s5f3);

        private static int callback_s5f3(int eqid, int end_status,
            ref int ackc5, IntPtr save_ptr)
        {
            TS5F3_attr_save save = (TS5F3_attr_save)Marshal.PtrToStructure(
                save_ptr, typeof(TS5F3_attr_save));

            // The user callback receives ackc5 by reference and the saved upara before the block
            // is released.
            save.callback(eqid, end_status, ref ackc5, save.upara);
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS5F3_attr_save))));
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }


        public int send_wait(ref int ackc5)
        {
            int rt = prilavel_api.GemSendS5F3(this.eqid, this.alid,
                this.aled, this.all_flag, ref ackc5, null, System.IntPtr.Zero);

            return rt;
        }

        /// <summary>
        /// Uses the given alid and all_flag without storing them, but still takes aled from the
        /// field.
        /// </summary>
        public int send_wait(UInt32 alid, int all_flag, ref int ackc5)
        {
            int rt = prilavel_api.GemSendS5F3(this.eqid, alid,
                this.aled, all_flag, ref ackc5, null, System.IntPtr.Zero);

            return rt;
        }
    }
}
