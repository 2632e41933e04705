/*
 * Requests one report's variable content from one equipment id with prilavel_api.GemSendS6F19 and
 * decodes the reply into a PrilavelRpContent. The rpid field names the report and is set by
 * constructors, set_rpid or the rpid-taking overloads. The asynchronous path saves the target,
 * callback, upara and an unmanaged TRP_CONTENT buffer through DshLib.save_attr, which
 * callback_S6F19 loads back. send_wait blocks and decodes inline. Both paths rely on
 * setup_err_info, which walks the native variable list, rebuilds the target's vid and value lists,
 * and frees the native content.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /////////////////////////////////////////////////////////
    //  DSHAX_S6F19_SEND
    /////////////////////////////////////////////////////////
    /// <summary>
    /// The C# version of DSHAX_S6F19_SEND.
    /// </summary>
    public class PrilavelS6F19Send : IDisposable
    {
        /// <summary>
        /// Saved whole via DshLib.save_attr. erinfo is the caller's target, and erptr is the reply
        /// buffer released by callback_S6F19 or the failure path.
        /// </summary>
        public struct TS6F19_attr_save
        {
            public UInt32 id;
            public PrilavelRpContent erinfo;
            public UInt32 upara;
            public IntPtr erptr;
            public PrilavelCallback.callback_s6f19 callback;
        }
        //  attribute
        public UInt32 rpid;
        /// <summary>
        /// Defaults to 0 unless a constructor sets it.
        /// </summary>
        public int eqid = 0;

        private bool disposed = false;

        public PrilavelS6F19Send()
        {
            new_up();
        }

        public PrilavelS6F19Send(UInt32 rpid)
        {
            this.rpid = rpid;
            new_up();
        }

        public PrilavelS6F19Send(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        public PrilavelS6F19Send(int eqid, UInt32 rpid)
        {
            this.eqid = eqid;
            this.rpid = rpid;
            new_up();
        }

        ~PrilavelS6F19Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(145, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(145, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(145, 1);
        }

        static public void reset_count()
        {
            PrilavelDebug.reset_trace_count(145);
        }

        static public int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(145, ref nc, ref dc, ref fc);
        }

        public void set_rpid(UInt32 rpid)
        {
            this.rpid = rpid;
        }

        /// <summary>
        /// Assigns rpid here and again in send_S6F19, so the field holds the argument either way.
        /// </summary>
        public int send(UInt32 rpid, ref PrilavelRpContent rspinfo,
            PrilavelCallback.callback_s6f19 callback, UInt32 upara)
        {
            this.rpid = rpid;
            return send_S6F19(rpid, ref rspinfo, callback, upara);
        }

        public int send_S6F19(UInt32 rpid, ref PrilavelRpContent rspinfo,
            PrilavelCallback.callback_s6f19 callback, UInt32 upara)
        {
            this.rpid = rpid;
            return this.send_S6F19(ref rspinfo, callback, upara);
        }

        public int send(ref PrilavelRpContent rspinfo,
            PrilavelCallback.callback_s6f19 callback, UInt32 upara)
        {
            return send_S6F19(ref rspinfo, callback, upara);
        }

        public int send_S6F19(ref PrilavelRpContent rspinfo,
            PrilavelCallback.callback_s6f19 callback, UInt32 upara)
        {
            // A null target returns -1 before allocating or sending.
            if (rspinfo == null) return -1;
            rspinfo.clear();
            TS6F19_attr_save save = new TS6F19_attr_save();
            save.id = this.rpid;
            save.callback = callback;
            save.upara = upara;
            save.erinfo = rspinfo;

            TRP_CONTENT erinfo = new TRP_CONTENT();
            // The zeroed TRP_CONTENT is copied into unmanaged memory as the reply buffer for the
            // asynchronous call.
            save.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(erinfo));
            Marshal.StructureToPtr(erinfo, save.erptr, false);

            IntPtr saveptr = DshLib.save_attr(save);

            int rt = prilavel_api.GemSendS6F19(this.eqid, this.rpid,
                        save.erptr, cback_s6f19,  saveptr);

            // On a negative result no callback will run, so the buffer and the save_attr entry are
            // freed here.
            if (rt < 0)
            {
                Marshal.FreeCoTaskMem(save.erptr);
                DshLib.free_attr(saveptr);
            }
            return rt;
        }




        /// <summary>
        /// Static field keeping the delegate passed to native code referenced.
        /// </summary>
        private static prilavel_api.CallbackS6F19Ptr cback_s6f19 = new prilavel_api.CallbackS6F19Ptr(callback_S6F19);

        private static int callback_S6F19(int eqid, int end_status,
            ref TRP_CONTENT einfo, IntPtr save_ptr)
        {
            // z0 starts as end_status so it holds a value even when decoding is skipped for a
            // negative status.
            int z0 = end_status;
            TS6F19_attr_save save = (TS6F19_attr_save)DshLib.load_attr(save_ptr);

            //  decode V_LIST
            if (end_status >= 0)
            {
                // A negative decode result is reported to the user callback as end_status -1,
                // although the native call itself succeeded.
                z0 = setup_err_info(ref save.erinfo, ref einfo);
                if (z0 < 0) end_status = -1;
            }

            // callback
            save.callback(eqid, end_status, ref save.erinfo, save.upara);
            if (end_status == 0) dsh_lib.DshFreeTRP_CONTENT(ref einfo);
            Marshal.FreeCoTaskMem(save.erptr);
            DshLib.free_attr(save_ptr);
            return 0;
        }



        /// <summary>
        /// Blocking form that stores id as rpid and, on a native result of 0, returns
        /// setup_err_info's result instead.
        /// </summary>
        public int send_wait(UInt32 id, ref PrilavelRpContent rspinfo)
        {
            if (rspinfo == null) return -1;
            this.rpid = id;
            rspinfo.clear();
            TRP_CONTENT erinfo = new TRP_CONTENT();

            int rt = prilavel_api.GemSendS6F19(this.eqid, this.rpid,
                ref erinfo, null, System.IntPtr.Zero);

            if (rt == 0)
            {
                rt = setup_err_info(ref rspinfo, ref erinfo);
            }
            return rt;
        }


        /// <summary>
        /// Returns 0 unless a list-type value fails in PrilavelCeContent.setup_v_L_list, whose
        /// negative result stops the loop and is returned. For v_count 3 where entry 1 fails, entry
        /// 2 is never read and the failure result comes back.
        /// </summary>
        private static int setup_err_info(ref PrilavelRpContent rspinfo, ref TRP_CONTENT einfo)
        {
            int rt = 0;
            //  decode V_LIST
            rspinfo.set_rpid(einfo.rpid);
            //  vid_count
            int vc1 = einfo.v_count;
            if (vc1 > 0)
            {
                // einfo.v_list는 IntPtr의 array이다.
                IntPtr[] ptrdata = new IntPtr[vc1];
                Marshal.Copy(einfo.v_list, ptrdata, 0, vc1);


                    // reset rspinfo
                    rspinfo.rpid = einfo.rpid;
                    // The target is cleared and refilled only when v_count is positive; with a
                    // count of 0 only the rpid is set.
                    rspinfo.clear();
                    rspinfo.vid_count = vc1;
                    if (vc1 > 0)
                    {
                        // vid_list is sized to the entry count up front, then set_vid fills it
                        // entry by entry.
                        Array.Resize(ref rspinfo.vid_list, vc1);
                        for (int j = 0; j < vc1; j++)
                        {
                            // v_ptr -> v_info
                            TV_CONTENT info = (TV_CONTENT)Marshal.PtrToStructure(
                                ptrdata[j], typeof(TV_CONTENT));

                            rspinfo.set_vid(info.vid);
                            // The returned index z0 selects the v_list slot that a list-type value
                            // is expanded into.
                            int z0 = rspinfo.add_v_value(
                                info.format, info.asize, info.dptr);
                            //  list인 경우,
                            if (info.format == 0)
                            {
                                if (info.asize > 0)
                                {
                                    rt = PrilavelCeContent.setup_v_L_list(
                                        ref info, ref rspinfo.v_list[z0]);
                                    if (rt < 0)
                                    {
                                        break;
                                    }
                                }
                            }
                        }
                    }
            }
            // The native content is freed here on every path, including a break out of the loop.
            dsh_lib.DshFreeTRP_CONTENT(ref einfo);
            return (rt);
        }
    }
}
