/*
 * Sends an S3F25 port action request to the equipment given by eqid and fills a
 * PrilavelPortActionRsp with the reply, either asynchronously through a callback or by blocking.
 * The action, port and named parameters come from action_info, which this class copies from the
 * caller and owns. Both paths build a native TPORT_INFO from action_info, call
 * prilavel_api.GemSendS3F25, and turn the returned TCACT_ERR_INFO into caack and error entries
 * with setup_err_info. In the asynchronous path, callback_S3F25 receives the callback, response
 * object and user value through a saved attribute block and frees it with the unmanaged error
 * buffer.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS3F25Send : IDisposable
    {
        public DshPortAction        action_info;
        public int                  eqid = 0;
        private bool                disposed = false;

        /// <summary>
        /// Passed through DshLib.save_attr to callback_S3F25. It holds the user's callback and
        /// upara, the response to fill, and the CoTaskMem buffer given to the native send.
        /// </summary>
        public struct TS3F25_attr_save
        {
            public uint                     upara;
            public PrilavelCallback.callback_s3f25 callback;
            public PrilavelPortActionRsp       rsp_info;
            public System.IntPtr             erptr;
        }

        public PrilavelS3F25Send()
        {
            action_info = new DshPortAction();
            new_up();
        }

        /// <summary>
        /// info is copied into a fresh object, so later changes to the caller's object do not
        /// affect the request, and Dispose never touches the caller's object.
        /// </summary>
        public PrilavelS3F25Send(ref DshPortAction info)
        {
            action_info = new DshPortAction();
            info.copy(ref action_info);
            new_up();
        }

        public PrilavelS3F25Send(int eqid)
        {
            this.eqid = eqid;
            action_info = new DshPortAction();
            new_up();
        }

        public PrilavelS3F25Send(int eqid, ref DshPortAction info)
        {
            this.eqid = eqid;
            action_info = new DshPortAction();
            info.copy(ref action_info);
            new_up();
        }

        ~PrilavelS3F25Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(134, -1);
        }

        /// <summary>
        /// Disposes only the owned copy in action_info. The disposed flag makes later calls do
        /// nothing.
        /// </summary>
        public void Dispose()
        {
            if (!disposed)
            {
                if (action_info != null)
                {
                    action_info.Dispose();
                    action_info = null;
                }

                System.GC.SuppressFinalize(this);

                disposed = true;
                PrilavelDebug.OutLogN(134, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(134, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(134);
        }

        public static int  get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(134, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Copies into the existing owned object, creating one first if Dispose has already
        /// released it.
        /// </summary>
        public void set_info(ref DshPortAction info)
        {
            if (action_info == null)
                action_info = new DshPortAction();

            info.copy(ref action_info);
        }


        public int send(ref PrilavelPortActionRsp rsp_info, PrilavelCallback.callback_s3f25 callback, uint upara)
        {
            return send_s3f25(ref rsp_info, callback, upara);
        }

        /// <summary>
        /// Static so the delegate passed to native code stays referenced while a reply is pending.
        /// </summary>
        private static prilavel_api.CallbackS3F25Ptr cback_s3f25 = new prilavel_api.CallbackS3F25Ptr(callback_S3F25);
        public int send_s3f25(ref PrilavelPortActionRsp rsp_info, PrilavelCallback.callback_s3f25 callback, uint upara)
        {
            if (action_info == null)
                return -1;

            if (rsp_info == null)
                return -1;

            rsp_info.clear();

            TS3F25_attr_save save_class = new TS3F25_attr_save();

            save_class.callback = callback;
            save_class.rsp_info = rsp_info;
            save_class.upara    = upara;

            TCACT_ERR_INFO erinfo = new TCACT_ERR_INFO();

            save_class.erptr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(System.Runtime.InteropServices.Marshal.SizeOf(erinfo));
            System.Runtime.InteropServices.Marshal.StructureToPtr(erinfo , save_class.erptr, false);

            System.IntPtr savePtr = DshLib.save_attr(save_class);

            TPORT_INFO act = new TPORT_INFO();
            int ret = 0;

            dsh_lib.DshInitTPORT_INFO(ref act, action_info.action, action_info.port, action_info.count);
            // Results are OR-ed, so any negative result leaves ret negative: 0, then -2, then 0
            // gives -2. With count 0, ret stays 0 and the action is sent with no parameters.
            for (int i=0; i<action_info.count; i++)
            {
                ret |= dsh_lib.DshAddTPORT_INFO(ref act,
                                                action_info.list[i].name,
                                                action_info.list[i].format,
                                                action_info.list[i].size,
                                                action_info.list[i].value);
            }

            if (ret >= 0)
            {
                ret = prilavel_api.GemSendS3F25(eqid, ref act,
                                          save_class.erptr,
                                          cback_s3f25, savePtr);
            }

            // On a negative result, the buffer and saved block are freed here. Otherwise
            // callback_S3F25 frees them after the reply.
            if (ret < 0)
            {
                System.Runtime.InteropServices.Marshal.FreeCoTaskMem(save_class.erptr);
                DshLib.free_attr(savePtr);
            }

            dsh_lib.DshFreeTPORT_INFO(ref act);

            return ret;
        }

        /// <summary>
        /// Unlike S2F43, caack and errors are copied only when end_status is 0. On failure the
        /// callback gets the response as cleared by send_s3f25.
        /// </summary>
        private static int callback_S3F25(int eqid, int end_status, ref TCACT_ERR_INFO rsp, System.IntPtr save_ptr)
        {
            TS3F25_attr_save save_class = (TS3F25_attr_save)DshLib.load_attr(save_ptr);

            if (end_status == 0)
            {
                setup_err_info(ref save_class.rsp_info, ref rsp);
            }

            save_class.callback(eqid, end_status, ref save_class.rsp_info, save_class.upara);

            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(save_class.erptr);
            DshLib.free_attr(save_ptr);

            return 0;
        }

        /// <summary>
        /// Blocking form: erinfo is passed by ref with no callback, and rsp_info is filled only
        /// when the send returns exactly 0.
        /// </summary>
        public int send_wait(ref PrilavelPortActionRsp rsp_info)
        {
            if (action_info == null)
                return -1;

            if (rsp_info == null)
                return -1;

            rsp_info.clear();

            TCACT_ERR_INFO erinfo = new TCACT_ERR_INFO();
            TPORT_INFO act = new TPORT_INFO();
            int ret = 0;

            dsh_lib.DshInitTPORT_INFO(ref act, action_info.action, action_info.port, action_info.count);
            for (int i=0; i<action_info.count; i++)
            {
                ret |= dsh_lib.DshAddTPORT_INFO(ref act,
                                                action_info.list[i].name,
                                                action_info.list[i].format,
                                                action_info.list[i].size,
                                                action_info.list[i].value);
            }

            if (ret >= 0)
            {
                ret = prilavel_api.GemSendS3F25(eqid, ref act, ref erinfo, null, System.IntPtr.Zero);
                dsh_lib.DshFreeTPORT_INFO(ref act);

                if (ret == 0)
                {
                    setup_err_info(ref rsp_info, ref erinfo);
                }
            }

            return ret;
        }

        /// <summary>
        /// err_list is read as err_count pointers to TERR_INFO. Each errtext pointer is read as an
        /// ANSI string and added with its errcode in that order. einfo is freed afterwards, so
        /// callers do not reuse it.
        /// </summary>
        private static void setup_err_info(ref PrilavelPortActionRsp rsp_info, ref TCACT_ERR_INFO einfo)
        {
            rsp_info.caack = einfo.caack;
            int count = einfo.err_count;

            if (einfo.err_count > 0)
            {
                System.IntPtr[] eptr = new System.IntPtr[count];
                System.Runtime.InteropServices.Marshal.Copy(einfo.err_list , eptr, 0, count);
                for (int i=0; i<einfo.err_count; i++)
                {
                    TERR_INFO err = (TERR_INFO)System.Runtime.InteropServices.Marshal.PtrToStructure(eptr[i], typeof(TERR_INFO));
                    rsp_info.add_error(err.errcode, System.Runtime.InteropServices.Marshal.PtrToStringAnsi(err.errtext));
                }
            }

            dsh_lib.DshFreeTCACT_ERR_INFO(ref einfo);
        }

    }
}
