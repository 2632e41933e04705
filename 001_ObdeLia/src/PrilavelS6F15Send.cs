/*
 * Requests the report content of one collection event id from one equipment id with
 * prilavel_api.GemSendS6F15 and decodes the reply into a PrilavelCeContent. The ceid field, set by
 * constructors, set_ceid or the ceid-taking overloads, selects the event for every send. The
 * asynchronous path saves the target content, callback, upara and an unmanaged TCE_CONTENT buffer
 * through DshLib.save_attr. callback_S6F15 then decodes the native reply into the saved target,
 * calls the user callback and frees the buffer and saved attribute. send_wait decodes inline after
 * a blocking call.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /////////////////////////////////////////////////////////
    //  DSHAX_S6F15_SEND
    /////////////////////////////////////////////////////////
    /// <summary>
    /// The C# version of DSHAX_S6F15_SEND.
    /// </summary>
    public class PrilavelS6F15Send : IDisposable
    {
        /// <summary>
        /// Saved whole through DshLib.save_attr. erinfo is the caller's target and erptr the reply
        /// buffer freed by callback_S6F15 or the failure path.
        /// </summary>
        public struct TS6F15_attr_save
        {
            public UInt32 id;
            public PrilavelCeContent erinfo;
            public UInt32 upara;
            public PrilavelCallback.callback_s6f15 callback;
            public IntPtr erptr;
        }
        //  attribute
        public UInt32 ceid;
        /// <summary>
        /// Defaults to 0 unless set by a constructor.
        /// </summary>
        public int eqid = 0;

        private bool disposed = false;

        public PrilavelS6F15Send()
        {
            new_up();
        }

        public PrilavelS6F15Send(UInt32 ceid)
        {
            this.ceid = ceid;
            new_up();
        }

        public PrilavelS6F15Send(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        public PrilavelS6F15Send(int eqid, UInt32 ceid)
        {
            this.eqid = eqid;
            this.ceid = ceid;
            new_up();
        }

        ~PrilavelS6F15Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(144, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(144, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(144, 1);
        }

        static public void reset_count()
        {
            PrilavelDebug.reset_trace_count(144);
        }

        static public int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(144, ref nc, ref dc, ref fc);
        }

        public void set_ceid(UInt32 ceid)
        {
            this.ceid = ceid;
        }

        public int send(UInt32 ceid, ref PrilavelCeContent rspinfo,
            PrilavelCallback.callback_s6f15 callback, UInt32 upara)
        {
            return send_S6F15(ceid, ref rspinfo, callback, upara);
        }

        /// <summary>
        /// Stores ceid in the field, so later parameterless sends reuse it.
        /// </summary>
        public int send_S6F15(UInt32 ceid, ref PrilavelCeContent rspinfo,
            PrilavelCallback.callback_s6f15 callback, UInt32 upara)
        {
            this.ceid = ceid;
            return this.send_S6F15(ref rspinfo, callback, upara);
        }

        public int send(ref PrilavelCeContent rspinfo,
            PrilavelCallback.callback_s6f15 callback, UInt32 upara)
        {
            return send_S6F15(ref rspinfo, callback, upara);
        }

        public int send_S6F15(ref PrilavelCeContent rspinfo,
            PrilavelCallback.callback_s6f15 callback, UInt32 upara)
        {
            // A null target returns -1 before any allocation or send.
            if (rspinfo == null) return -1;
            // Cleared before sending, so a reply never appends to earlier content.
            rspinfo.clear();

            TS6F15_attr_save save = new TS6F15_attr_save();
            save.id = this.ceid;
            save.callback = callback;
            save.upara = upara;
            save.erinfo = rspinfo;

            TCE_CONTENT erinfo = new TCE_CONTENT();
            // A zeroed TCE_CONTENT copied to unmanaged memory serves as the reply buffer for the
            // asynchronous call.
            save.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(erinfo));
            Marshal.StructureToPtr(erinfo, save.erptr, false);

            IntPtr saveptr = DshLib.save_attr(save);

            int rt = prilavel_api.GemSendS6F15(this.eqid, this.ceid,
                        save.erptr, cback_s6f15, saveptr);

            // A negative result means no callback will free these, so both are released here.
            if (rt < 0)
            {
                Marshal.FreeCoTaskMem(save.erptr);
                DshLib.free_attr(saveptr);
            }
            return rt;
        }

        /// <summary>
        /// Static field keeping the native-facing delegate referenced.
        /// </summary>
        private static prilavel_api.CallbackS6F15Ptr cback_s6f15 = new prilavel_api.CallbackS6F15Ptr(callback_S6F15);

        /// <summary>
        /// The user callback runs for every status; decoding happens for any non-negative status,
        /// but the native content is freed only for status 0.
        /// </summary>
        private static int callback_S6F15(int eqid, int end_status,
            ref TCE_CONTENT einfo, IntPtr save_ptr)
        {
            TS6F15_attr_save save = (TS6F15_attr_save)DshLib.load_attr(save_ptr);

            //  decode V_LIST
            if (end_status >= 0)
            {
                // Fills the saved PrilavelCeContent from the native content.
                save.erinfo.decode_TCE_CONTENT(ref einfo);
            }


            // callback
            save.callback(eqid, end_status, ref save.erinfo, save.upara);
            if (end_status == 0) dsh_lib.DshFreeTCE_CONTENT(ref einfo);
            Marshal.FreeCoTaskMem(save.erptr);
            DshLib.free_attr(save_ptr);
            return 0;
        }



        /// <summary>
        /// Stores ceid in the field, then runs the blocking send.
        /// </summary>
        public int send_wait(UInt32 ceid, ref PrilavelCeContent rspinfo)
        {
            this.ceid = ceid;
            return send_wait(ref rspinfo);
        }

        public int send_wait(ref PrilavelCeContent rspinfo)
        {
            // Returns -1 on a null target without calling native code.
            if (rspinfo == null) return -1;
            rspinfo.clear();

            TCE_CONTENT erinfo = new TCE_CONTENT();

            int rt = prilavel_api.GemSendS6F15(this.eqid, this.ceid,
                ref erinfo, null, System.IntPtr.Zero);

            // Decodes and frees the native content only when the result is exactly 0.
            if (rt == 0)
            {
                rspinfo.decode_TCE_CONTENT(ref erinfo);
                dsh_lib.DshFreeTCE_CONTENT(ref erinfo);
            }
            return rt;
        }
    }
}
