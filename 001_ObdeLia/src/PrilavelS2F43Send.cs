/*
 * Sends an S2F43 request to the equipment given by eqid and fills a DshSpoolRsp with the reply,
 * either asynchronously through a callback or by blocking until the reply arrives. The request is
 * a PrilavelSpoolSend list of streams, each with function codes. Both paths turn sp_info into a
 * native TSPOOL_INFO with setup_spool_info, call prilavel_api.GemSendS2F43, and copy the returned
 * TSPOOL_ERR_INFO into the caller's response with setup_rsp_info. In the asynchronous path, the
 * callback, response object and user value travel to callback_S2F43 in a saved attribute block,
 * together with an unmanaged error buffer.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS2F43Send : IDisposable
    {
        public PrilavelSpoolSend     sp_info;
        public int              eqid = 0;
        private bool            disposed = false;

        /// <summary>
        /// Carried from send_s2f43 to callback_S2F43 through DshLib.save_attr. It holds the user's
        /// callback and upara, the response object to fill, and the CoTaskMem buffer given to the
        /// native send as its error-info target.
        /// </summary>
        public struct TS2F43_attr_save
        {
            public uint                     upara;
            public PrilavelCallback.callback_s2f43 callback;

            public DshSpoolRsp              rsp_info;
            public System.IntPtr            erptr;
        }

        public PrilavelS2F43Send()
        {
            sp_info = new PrilavelSpoolSend();
            new_up();
        }

        /// <summary>
        /// The fresh PrilavelSpoolSend is replaced at once; sp_info ends up referring to the
        /// caller's object, not a copy, so later changes by the caller show up in the next send.
        /// </summary>
        public PrilavelS2F43Send(ref PrilavelSpoolSend info)
        {
            sp_info = new PrilavelSpoolSend();
            sp_info = info;
            new_up();
        }

        public PrilavelS2F43Send(int eqid)
        {
            this.eqid = eqid;
            sp_info   = new PrilavelSpoolSend();
            new_up();
        }

        public PrilavelS2F43Send(int eqid, ref PrilavelSpoolSend info)
        {
            this.eqid = eqid;
            sp_info   = new PrilavelSpoolSend();
            sp_info   = info;
            new_up();
        }

        /// <summary>
        /// Runs only if Dispose was never called, because Dispose suppresses finalization. Dispose
        /// logs with 0 and then this logs with -1, so a finalized object is counted under both.
        /// </summary>
        ~PrilavelS2F43Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(122, -1);
        }

        /// <summary>
        /// The disposed flag makes repeat calls do nothing. Because sp_info may be the caller's own
        /// object (from the ref constructors or set_info), clearing it here also clears the
        /// caller's object.
        /// </summary>
        public void Dispose()
        {
            if (!disposed)
            {
                if (sp_info != null)
                {
                    sp_info.clear();
                    sp_info = null;
                }

                System.GC.SuppressFinalize(this);

                disposed = true;
                PrilavelDebug.OutLogN(122, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(122, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(122);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(122, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Whatever object the null check creates is replaced on the next line, so after the call
        /// sp_info is always info itself, not a copy.
        /// </summary>
        public void set_info(ref PrilavelSpoolSend info)
        {
            if (sp_info != null)
                sp_info = new PrilavelSpoolSend();

            sp_info = info;
        }

        public int send(ref DshSpoolRsp rsp_info, PrilavelCallback.callback_s2f43 callback, uint upara)
        {
            return send_s2f43(ref rsp_info, callback, upara);
        }

        /// <summary>
        /// Held in a static field so the delegate handed to native code stays referenced while a
        /// reply is pending and cannot be collected.
        /// </summary>
        private static prilavel_api.CallbackS2F43Ptr cback_s2f43 = new prilavel_api.CallbackS2F43Ptr(callback_S2F43);
        public int send_s2f43(ref DshSpoolRsp rsp_info, PrilavelCallback.callback_s2f43 callback, uint upara)
        {
            // Returns -1 before anything is allocated when the response object or the request data
            // is missing.
            if (rsp_info == null)
                return -1;

            if (sp_info == null)
                return -1;

            // Cleared up front so a failed send leaves no data from an earlier reply.
            rsp_info.clear();

            TSPOOL_INFO sp = new TSPOOL_INFO();

            int ret = 0;

            TS2F43_attr_save save_class = new TS2F43_attr_save();

            save_class.callback = callback;
            save_class.rsp_info = rsp_info;
            save_class.upara    = upara;

            TSPOOL_ERR_INFO erinfo = new TSPOOL_ERR_INFO();

            // An empty TSPOOL_ERR_INFO is copied into CoTaskMem, giving the native side a fixed
            // unmanaged address to write the reply into after this method returns.
            save_class.erptr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(System.Runtime.InteropServices.Marshal.SizeOf(erinfo));
            System.Runtime.InteropServices.Marshal.StructureToPtr(erinfo , save_class.erptr, false);

            System.IntPtr savePtr = DshLib.save_attr(save_class);

            ret = setup_spool_info(ref sp, ref sp_info);

            if (ret >= 0)
            {
                ret = prilavel_api.GemSendS2F43(eqid, ref sp,
                                          save_class.erptr,
                                          cback_s2f43, savePtr);
            }

            // On any negative result, the error buffer and the saved block are released here.
            // Otherwise callback_S2F43 releases them once the reply arrives.
            if (ret < 0)
            {
                System.Runtime.InteropServices.Marshal.FreeCoTaskMem(save_class.erptr);
                DshLib.free_attr(savePtr);
            }

            // The native request is freed on every path, including when setup_spool_info stopped
            // partway.
            dsh_lib.DshFreeTSPOOL_INFO(ref sp);

            return ret;
        }

        private static int callback_S2F43(int eqid, int end_status, ref TSPOOL_ERR_INFO rsp, System.IntPtr save_ptr)
        {
            TS2F43_attr_save save_class = (TS2F43_attr_save)DshLib.load_attr(save_ptr);

            // rsack is copied even when end_status is non-zero, so the caller sees it on a failed
            // exchange. The per-stream error list is filled only when end_status is 0.
            save_class.rsp_info.rsack = rsp.rsack;
            if (end_status == 0)
            {
                setup_rsp_info(ref save_class.rsp_info, ref rsp);
            }

            save_class.callback(eqid, end_status, ref save_class.rsp_info, save_class.upara);

            // Released after the user callback returns, which completes the handover of ownership
            // from send_s2f43.
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(save_class.erptr);
            DshLib.free_attr(save_ptr);

            return 0;
        }

        /// <summary>
        /// A stack TSPOOL_ERR_INFO is passed by ref with no callback. The reply is copied into
        /// rsp_info only when the send returns exactly 0; any other result is returned with
        /// rsp_info left cleared.
        /// </summary>
        public int send_wait(ref DshSpoolRsp rsp_info)
        {
            if (rsp_info == null)
                return -1;

            if (sp_info == null)
                return -1;

            rsp_info.clear();

            TSPOOL_INFO sp = new TSPOOL_INFO();

            int ret = 0;

            TSPOOL_ERR_INFO erinfo = new TSPOOL_ERR_INFO();

            ret = setup_spool_info(ref sp, ref sp_info);

            if (ret >= 0)
            {
                ret = prilavel_api.GemSendS2F43(eqid, ref sp,
                                          ref erinfo,
                                          null, System.IntPtr.Zero);
                dsh_lib.DshFreeTSPOOL_INFO(ref sp);

                if (ret == 0)
                {
                    setup_rsp_info(ref rsp_info, ref erinfo);
                }
            }

            return ret;
        }

        /// <summary>
        /// Builds one TSTRE_INFO per stream and appends it to rinfo. A failing function add only
        /// ends that stream's inner loop, because ret is then overwritten by the stream add. Only a
        /// failing DshPutTSPOOL_INFO stops the outer loop. With count 0 the result is 0 and rinfo
        /// is only initialised.
        /// </summary>
        private int setup_spool_info(ref TSPOOL_INFO rinfo, ref PrilavelSpoolSend sp_info )
        {
            int ret = 0;
            dsh_lib.DshInitTSPOOL_INFO(ref rinfo, sp_info.count);
            for (int i=0; i<sp_info.count; i++)
            {
                TSTRE_INFO  sp_stre = new TSTRE_INFO();
                int fcount = sp_info.list[i].count;
                dsh_lib.DshInitTSTRE_INFO( ref sp_stre, sp_info.list[i].stream, fcount);
                for (int j=0; j<fcount; j++)
                {
                    ret = dsh_lib.DshPutTSTRE_INFO(ref sp_stre, sp_info.list[i].func_list[j]);
                    if (ret < 0)
                        break;
                }

                ret = dsh_lib.DshPutTSPOOL_INFO(ref rinfo, ref sp_stre);
                // The stream block is freed right after it is added, so PrilavelPutTSPOOL_INFO
                // must keep its own copy.
                dsh_lib.DshFreeTSTRE_INFO(ref sp_stre);
                if (ret < 0)
                    break;

            }

            return ret;
        }

        /// <summary>
        /// stre_list is read as err_count pointers, each to a TSTRE_ERR_INFO whose func_list holds
        /// f_count ints. For example, err_count 2 with f_count 3 and 0 gives two units, the first
        /// with three function codes and the second with none. einfo is freed at the end, so the
        /// callers do not touch it afterwards.
        /// </summary>
        private static void setup_rsp_info(ref DshSpoolRsp rsp_info, ref TSPOOL_ERR_INFO einfo)
        {
            rsp_info.rsack = einfo.rsack;
            if (einfo.err_count > 0)
            {
                System.IntPtr[] eptr = new System.IntPtr[einfo.err_count];
                System.Runtime.InteropServices.Marshal.Copy(einfo.stre_list , eptr, 0, einfo.err_count);
                rsp_info.count = einfo.err_count;
                rsp_info.list  = new PrilavelSpoolRspUnit [einfo.err_count];
                for (int i=0; i<einfo.err_count; i++)

                {
                    rsp_info.list[i] = new PrilavelSpoolRspUnit();
                    TSTRE_ERR_INFO stre_info = (TSTRE_ERR_INFO)System.Runtime.InteropServices.Marshal.PtrToStructure(eptr[i], typeof(TSTRE_ERR_INFO));

                    rsp_info.list[i].stream = stre_info.stream;
                    rsp_info.list[i].strack = stre_info.strack;
                    // The unit's function list is reset here before add_func refills it from fptr.
                    rsp_info.list[i].clear();
                    if (stre_info.f_count > 0)
                    {
                        int [] fptr = new int[stre_info.f_count];
                        System.Runtime.InteropServices.Marshal.Copy(stre_info.func_list , fptr, 0, stre_info.f_count);
                        for (int j=0; j<stre_info.f_count; j++)
                        {
                            rsp_info.list[i].add_func(fptr[j]);
                        }
                    }
                }
            }

            dsh_lib.DshFreeTSPOOL_ERR_INFO(ref einfo);
        }
    }
}
