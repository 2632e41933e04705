/*
 * Sends an alarm notification for one alarm id on one equipment id through
 * prilavel_api.GemNotifyAlarm, either asynchronously with a user callback or synchronously through
 * send_wait. The asynchronous path first checks GemGetAlEnabled, then packs the callback and upara
 * into an unmanaged block. The block's pointer travels through the native call and comes back in
 * the static callback_NotifyAlarm, which calls the user callback and frees the block. The
 * overloads without an alid argument read the alid field, so a constructor, set_alid or an
 * alid-taking overload must set it first.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /////////////////////////////////////////////////////////
    //  DSHAX_S5F1_SEND
    /////////////////////////////////////////////////////////
    /// <summary>
    /// The C# version of DSHAX_S5F1_SEND.
    /// </summary>
    public class PrilavelS5F1Send : IDisposable
    {
        /// <summary>
        /// Laid out at the start of the unmanaged save block; a pointer-sized slot holding the
        /// DshLib.save_attr result for the callback follows it at offset Marshal.SizeOf of this
        /// struct.
        /// </summary>
        public struct TS5F1_attr_save
        {
            public UInt32 alid;
            public UInt32 upara;
            public PrilavelCallback.callback_s5f1 callback;
        }
        //  attribute
        public UInt32 alid;
        /// <summary>
        /// Defaults to 0 when a constructor without eqid is used.
        /// </summary>
        public int eqid = 0;

        private bool disposed = false;

        public PrilavelS5F1Send()
        {
            new_up();
        }

        public PrilavelS5F1Send(UInt32 alid)
        {
            this.alid = alid;
            new_up();
        }

        public PrilavelS5F1Send(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        public PrilavelS5F1Send(int eqid, UInt32 alid)
        {
            this.eqid = eqid;
            this.alid = alid;
            new_up();
        }

        /// <summary>
        /// Runs only when Dispose was never called. Dispose logs 0 under id 138 and then this logs
        /// -1.
        /// </summary>
        ~PrilavelS5F1Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(138, -1);
        }

        /// <summary>
        /// The disposed flag makes repeat calls do nothing, so 0 is logged at most once per
        /// instance.
        /// </summary>
        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(138, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(138, 1);
        }

        static public void reset_count()
        {
            PrilavelDebug.reset_trace_count(138);
        }

        static public int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(138, ref nc, ref dc, ref fc);
        }

        public void set_alid(UInt32 alid)
        {
            this.alid = alid;
        }

        public int send(UInt32 alid, int alflag, PrilavelCallback.callback_s5f1 callback, UInt32 upara)
        {
            return send_s5f1(alid, alflag, callback, upara);
        }

        /// <summary>
        /// Overwrites the alid field, so later parameterless sends reuse this value.
        /// </summary>
        public int send_s5f1(UInt32 alid, int alflag, PrilavelCallback.callback_s5f1 callback, UInt32 upara)
        {
            this.alid = alid;
            return this.send_s5f1(alflag, callback, upara);
        }

        public int send(int alflag, PrilavelCallback.callback_s5f1 callback, UInt32 upara)
        {
            return send_s5f1(alflag, callback, upara);
        }

        public int send_s5f1(int alflag, PrilavelCallback.callback_s5f1 callback, UInt32 upara)
        {
            // A result of 0 returns 300 before any memory is allocated or any message is sent.
            int alen = prilavel_api.GemGetAlEnabled(this.eqid, this.alid);
            if (alen == 0) return 300;


            TS5F1_attr_save sv = new TS5F1_attr_save();
            sv.callback = callback;
            sv.upara = upara;
            sv.alid = alid;
            // Holds the marshalled struct plus one extra IntPtr slot. On success
            // callback_NotifyAlarm owns and frees it, not this method.
            IntPtr saveptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(sv) + IntPtr.Size);
            Marshal.StructureToPtr(sv, saveptr, false);
            Marshal.WriteIntPtr(saveptr, Marshal.SizeOf(sv), DshLib.save_attr(sv.callback));


            // Passes the static delegate and saveptr; the native side hands saveptr back to
            // callback_NotifyAlarm.
            int rt = prilavel_api.GemNotifyAlarm(this.eqid, this.alid, alflag,
                    cback_s5f1, saveptr);

            // On a negative result no callback will free the block, so both the save_attr entry
            // and the block are released here.
            if (rt < 0) { DshLib.free_attr(Marshal.ReadIntPtr(saveptr, Marshal.SizeOf(sv))); Marshal.FreeCoTaskMem(saveptr); }
            return rt;
        }


        /// <summary>
        /// The static field keeps the delegate passed to native code referenced for the lifetime of
        /// the type.
        /// </summary>
        private static prilavel_api.CallbackNotifyAlarmPtr cback_s5f1 = new prilavel_api.CallbackNotifyAlarmPtr(callback_NotifyAlarm);
        private static int callback_NotifyAlarm(int eqid, int end_status,
            UInt32 alid, IntPtr save_ptr)
        {
            TS5F1_attr_save sv = (TS5F1_attr_save)Marshal.PtrToStructure(
                save_ptr, typeof(TS5F1_attr_save));

            // The user callback runs before the block is freed, because sv.upara and the trailing
            // slot are read from it.
            sv.callback(eqid, end_status, alid, sv.upara);
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS5F1_attr_save))));
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }


        /// <summary>
        /// Synchronous form: uses the alid argument without storing it, applies the same enabled
        /// check, and passes no callback or save pointer.
        /// </summary>
        public int send_wait(UInt32 alid, int alflag)
        {
            int az = prilavel_api.GemGetAlEnabled(this.eqid, alid);
            if (az == 0) return 300;


            int rt = prilavel_api.GemNotifyAlarm(this.eqid, alid, alflag,
                    null, System.IntPtr.Zero);

            return rt;
        }
    }
}
