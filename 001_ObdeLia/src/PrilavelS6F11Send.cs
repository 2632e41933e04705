/*
 * Sends an event report for one collection event id on one equipment id through
 * prilavel_api.GemNotifyEvent, either with a user callback or synchronously with send_wait. Both
 * paths first ask GemGetCeEnabled and return 300 without sending when it reports 0. The callback
 * path packs ceid, upara and the callback into an unmanaged block plus a trailing save_attr slot.
 * The static callback_NotifyEvent receives that block back, calls the user callback and frees it.
 * The parameterless overloads read the ceid field, which constructors, set_ceid or the ceid-taking
 * overloads set.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /////////////////////////////////////////////////////////
    //  DSHAX_S6F11_SEND
    /////////////////////////////////////////////////////////
    /// <summary>
    /// The C# version of DSHAX_S6F11_SEND.
    /// </summary>
    public class DshS6F11Send : IDisposable
    {
        // save_callback
        public struct TS6F11_attr_save
        {
            /// <summary>
            /// Stored at the start of the save block; the DshLib.save_attr result for the callback
            /// sits right after it.
            /// </summary>
            public UInt32 ceid;
            public UInt32 upara;
            public PrilavelCallback.callback_s6f11 callback;
        }

        //  attribute
        public UInt32 ceid;
        /// <summary>
        /// Defaults to 0 unless a constructor sets it.
        /// </summary>
        public int eqid = 0;

        private bool disposed = false;

        public DshS6F11Send()
        {
            new_up();
        }

        public DshS6F11Send(UInt32 ceid)
        {
            this.ceid = ceid;
            new_up();
        }

        public DshS6F11Send(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        public DshS6F11Send(int eqid, UInt32 ceid)
        {
            this.eqid = eqid;
            this.ceid = ceid;
            new_up();
        }

        /// <summary>
        /// Runs only without an earlier Dispose; logs 0 via Dispose, then -1 under id 142.
        /// </summary>
        ~DshS6F11Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(142, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(142, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(142, 1);
        }

        static public void reset_count()
        {
            PrilavelDebug.reset_trace_count(142);
        }

        static public int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(142, ref nc, ref dc, ref fc);
        }

        public void set_ceid(UInt32 ceid)
        {
            this.ceid = ceid;
        }

        public int send(UInt32 ceid, PrilavelCallback.callback_s6f11 callback, UInt32 upara)
        {
            return send_s6f11(ceid, callback, upara);
        }

        /// <summary>
        /// Stores ceid in the field before delegating, so the value persists for later calls.
        /// </summary>
        public int send_s6f11(UInt32 ceid, PrilavelCallback.callback_s6f11 callback, UInt32 upara)
        {
            this.ceid = ceid;
            return this.send_s6f11(callback, upara);
        }

        public int send(PrilavelCallback.callback_s6f11 callback, UInt32 upara)
        {
            return send_s6f11(callback, upara);
        }

        public int send_s6f11(PrilavelCallback.callback_s6f11 callback, UInt32 upara)
        {
            // A result of 0 returns 300 before anything is allocated.
            int aen = prilavel_api.GemGetCeEnabled(this.eqid, this.ceid);
            if (aen == 0) return 300;

            TS6F11_attr_save save = new TS6F11_attr_save();
            save.callback = callback;
            save.upara = upara;
            save.ceid = ceid;
            // Struct size plus one IntPtr slot; freed here on failure or in callback_NotifyEvent
            // otherwise.
            IntPtr saveptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(save) + IntPtr.Size);
            Marshal.StructureToPtr(save, saveptr, false);
            Marshal.WriteIntPtr(saveptr, Marshal.SizeOf(save), DshLib.save_attr(save.callback));

            int rt = prilavel_api.GemNotifyEvent(this.eqid, this.ceid,
                        cback_s6f11, saveptr);

            // A negative result means the callback never runs, so both allocations are released
            // here.
            if (rt < 0) { DshLib.free_attr(Marshal.ReadIntPtr(saveptr, Marshal.SizeOf(save))); Marshal.FreeCoTaskMem(saveptr); }
            return rt;
        }

        /// <summary>
        /// The static field keeps the delegate passed to native code referenced.
        /// </summary>
        private static prilavel_api.CallbackNotifyEventPtr cback_s6f11 = new prilavel_api.CallbackNotifyEventPtr(callback_NotifyEvent);

        private static int callback_NotifyEvent(int eqid, int end_status,
                UInt32 ceid, IntPtr save_ptr)
        {
            TS6F11_attr_save save = (TS6F11_attr_save)Marshal.PtrToStructure(
                                save_ptr, typeof(TS6F11_attr_save));

            // The user callback gets the ceid reported by the native side, not the saved one,
            // along with the saved upara.
            save.callback(eqid, end_status, ceid, save.upara);
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS6F11_attr_save))));
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }

        /// <summary>
        /// Uses the ceid argument without storing it and passes neither callback nor save pointer.
        /// </summary>
        public int send_wait(UInt32 ceid)
        {
            int aen = prilavel_api.GemGetCeEnabled(this.eqid, ceid);
            if (aen == 0) return 300;


            int rt = prilavel_api.GemNotifyEvent(this.eqid, ceid, null, 
                        System.IntPtr.Zero);

            return rt;
        }
    }
}
