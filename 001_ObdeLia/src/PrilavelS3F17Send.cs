/*
 * Sends the carrier action held in ca_info to equipment eqid through GemSendS3F17 and collects the
 * reply's acknowledge and error list into a DshCarActionRsp. setup_action_info turns ca_info into
 * a native TCACT_INFO with one TCACT_PARA per attribute, chosen by attr_index. send_s3f17 stores
 * the callback, the response object, upara and an unmanaged error buffer through DshLib.save_attr
 * and hands them to the static cback_s3f17. callback_S3F17 then fills the response, invokes the
 * caller and frees both. send_wait passes no callback and reads errors from a local TCACT_ERR_INFO
 * once the call returns 0.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
//--------------------------------------------------------------------
//  PrilavelS3F17Send
//--------------------------------------------------------------------

    public class DshS3F17Send : IDisposable
    {
        /// <summary>
        /// Created in every constructor and filled from the caller's object through
        /// PrilavelCarAction.copy; only Dispose sets it to null.
        /// </summary>
        public PrilavelCarAction ca_info;    // Carrier Action Info
        public int eqid;
        
        private bool disposed = false;
        
        public DshS3F17Send() {
            ca_info = new PrilavelCarAction();
            new_up();
        }

        public DshS3F17Send(ref PrilavelCarAction info) {
            ca_info = new PrilavelCarAction();
            // A null info throws here, unlike set_info, which puts a new object in its place.
            info.copy(ref ca_info);
            new_up();
        }

        public DshS3F17Send(int eqid) {
            this.eqid = eqid;
            ca_info = new PrilavelCarAction();
            new_up();
        }
        
        public DshS3F17Send(int eqid, ref PrilavelCarAction info) {
            this.eqid = eqid;
            ca_info = new PrilavelCarAction();
            info.copy(ref ca_info);
            new_up();
        }

        ~DshS3F17Send() {
            Dispose();
            PrilavelDebug.OutLogN(130, -1);
        }

        public void Dispose() {
            if (!disposed) {
                // Nulling ca_info makes both send methods return -1 after disposal.
                if (ca_info != null) {
                    ca_info.Dispose();
                    ca_info = null;
                }
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(130, 0);
            }
        }

        private void new_up() {
            PrilavelDebug.OutLogN(130, 1);
        }

        public static void reset_count() {
            PrilavelDebug.reset_trace_count(130);
        }

        /// <summary>
        /// Returns the debug counters kept under id 130 for this class: nc, dc and fc receive the
        /// counts filled in by PrilavelDebug.
        /// </summary>
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
            return PrilavelDebug.get_trace_count(130, ref nc, ref dc, ref fc);
        }


        /// <summary>
        /// A null argument is replaced by a fresh PrilavelCarAction before copying, so the held
        /// info is reset rather than left untouched.
        /// </summary>
        public void set_info(ref PrilavelCarAction ca_info) {
            if (ca_info == null) ca_info = new PrilavelCarAction();
            ca_info.copy(ref this.ca_info);
        }

        public int send(
            ref DshCarActionRsp rsp_info, 
            PrilavelCallback.callback_s3f17 callback, 
            uint upara) {
            return send_s3f17(ref rsp_info, callback, upara);
        }

        public int send_s3f17(
            ref DshCarActionRsp rsp_info, 
            PrilavelCallback.callback_s3f17 callback, 
            uint upara) {
            // Both objects must exist; rsp_info is cleared before sending so it holds only this
            // reply.
            if (ca_info == null) return(-1);
            if (rsp_info == null) return(-1);

            rsp_info.clear();

            int ret = 0;
            TS3F17_attr_save save;
            save = new TS3F17_attr_save();
            save.callback = callback;
            save.rsp_info = rsp_info;
            save.upara = upara;

            TCACT_ERR_INFO er_info = new TCACT_ERR_INFO();
            // The error buffer is unmanaged and starts from a default struct; it is freed either
            // below on failure or in callback_S3F17.
            save.erptr = Marshal.AllocCoTaskMem (Marshal.SizeOf(er_info));
            Marshal.StructureToPtr(er_info, save.erptr, false);


            // save is stored through DshLib.save_attr and read back with load_attr in
            // callback_S3F17.
            IntPtr save_ptr = DshLib.save_attr(save);

            TCACT_INFO cact_info = new TCACT_INFO();
            ret = setup_action_info(ref cact_info);
            // A negative result from setup_action_info skips the send, and ret then drives the
            // cleanup below.
            if (ret >= 0) {
                ret = prilavel_api.GemSendS3F17(eqid, ref cact_info, 
                        save.erptr, cback_s3f17, save_ptr);
            } 
            // On a negative result the error buffer and saved attributes are freed here; otherwise
            // callback_S3F17 frees them.
            if (ret < 0) {
                Marshal.FreeCoTaskMem (save.erptr);
                DshLib.free_attr (save_ptr);
            }
            // cact_info is freed on every path, including the asynchronous one.
            dsh_lib.DshFreeTCACT_INFO (ref cact_info);
            return ret;            
        }

        public struct TS3F17_attr_save
        {
            public uint upara;
            public PrilavelCallback.callback_s3f17 callback;
            public DshCarActionRsp rsp_info;
            public IntPtr erptr;
        }

        /// <summary>
        /// Kept in a static field so the delegate handed to native code stays referenced for the
        /// life of the type.
        /// </summary>
        private static prilavel_api.CallbackS3F17Ptr cback_s3f17 =
                    new prilavel_api.CallbackS3F17Ptr(callback_S3F17);

        private static int callback_S3F17(int eqid, int end_status, 
                        ref TCACT_ERR_INFO rsp, IntPtr save_ptr) {
            // The saved struct holds the caller's rsp_info reference, so caack and the errors are
            // written into the object the caller passed.
            TS3F17_attr_save save = (TS3F17_attr_save) DshLib.load_attr(save_ptr);

            // caack is copied even for a negative end_status, but the error list is read only when
            // end_status is non-negative.
            save.rsp_info.caack = rsp.caack;
            if (end_status >= 0) {
                int n = rsp.err_count;
                if (n > 0) {
                    IntPtr []ptr = new IntPtr [n];
                    // err_list is an array of err_count pointers, each to one TERR_INFO whose text
                    // is copied to a managed string.
                    Marshal.Copy (rsp.err_list, ptr, 0, n);
                    for (int i = 0; i < n; i++) {
                        TERR_INFO cinfo = (TERR_INFO)Marshal.PtrToStructure(ptr[i], 
                                            typeof(TERR_INFO));
                        save.rsp_info.add_error (cinfo.errcode, 
                                        Marshal.PtrToStringAnsi(cinfo.errtext));
                    }
                }
            }

            save.callback.Invoke (eqid, end_status, ref save.rsp_info,
                                    save.upara);
            // The native error list is freed only when end_status is exactly 0, while the error
            // buffer and saved attributes are freed on every callback.
            if (end_status == 0) dsh_lib.DshFreeTCACT_ERR_INFO (ref rsp);
            Marshal.FreeCoTaskMem (save.erptr);
            DshLib.free_attr (save_ptr);
            return 0;
        }

        public int send_wait(ref DshCarActionRsp rsp_info) {
            if (ca_info == null) return(-1);
            if (rsp_info == null) return(-1);

            rsp_info.clear();

            int ret = 0;
            TCACT_ERR_INFO er_info = new TCACT_ERR_INFO();
            TCACT_INFO cact_info = new TCACT_INFO();

            ret = setup_action_info(ref cact_info);
            if (ret >= 0) {
                // Here er_info is a local passed by reference with no callback, so the reply is
                // read as soon as the call returns.
                ret = prilavel_api.GemSendS3F17(eqid, ref cact_info, ref er_info, 
                                            null, IntPtr.Zero);
                dsh_lib.DshFreeTCACT_INFO (ref cact_info);
                // Errors are copied, and the native error info is freed, only when the send
                // returns exactly 0.
                if (ret == 0) {
                    int n = er_info.err_count;
                    if (n > 0) {
                        IntPtr []ptr = new IntPtr [n];
                        Marshal.Copy (er_info.err_list, ptr, 0, n);
                        for (int i = 0; i < n; i++) {
                            TERR_INFO cinfo = (TERR_INFO)Marshal.PtrToStructure(ptr[i], 
                                                typeof(TERR_INFO));
                            rsp_info.add_error (cinfo.errcode, 
                                            Marshal.PtrToStringAnsi(cinfo.errtext));
                        }
                    }
                    dsh_lib.DshFreeTCACT_ERR_INFO (ref er_info);
                } 
            }
            return ret;            
        }

        private int setup_action_info(ref TCACT_INFO cinfo) {
            int ret = 0;
            // The native info is sized from ca_info.count, then one parameter per list entry is
            // built and added in list order.
            dsh_lib.DshInitTCACT_INFO (ref cinfo, ca_info.caction_index, 
                        ca_info.carid, ca_info.port, ca_info.count);
            // The same para is passed to DshMakeTCACT_PARA on each pass and then added to cinfo.
            TCACT_PARA para = new TCACT_PARA();
            for (int i = 0; i < ca_info.count; i++) {
                // attr_index picks which field of the entry becomes the value; e.g. index 2 sends
                // capacity and index 6 sends location.
                switch (ca_info.list[i].attr_index) {
                case 0:             // ATTR_CST_TYPE
                    dsh_lib.DshMakeTCACT_PARA (ref para, ca_info.list[i].attr_index,
                            ca_info.list[i].objtype);
                    break;
                case 1:             // ATTR_CST_ID
                    dsh_lib.DshMakeTCACT_PARA (ref para, ca_info.list[i].attr_index,
                            ca_info.list[i].objid);
                    break;
                case 2:             // ATTR_TOTAL_CAPACITY
                    dsh_lib.DshMakeTCACT_PARA (ref para, ca_info.list[i].attr_index,
                            ca_info.list[i].capacity);
                    break;
                case 3:             // ATTR_ACCESSING_STATUS
                    dsh_lib.DshMakeTCACT_PARA (ref para, ca_info.list[i].attr_index,
                            ca_info.list[i].access_status);
                    break;
                case 4:             // ATTR_ID_READ
                    dsh_lib.DshMakeTCACT_PARA (ref para, ca_info.list[i].attr_index,
                            ca_info.list[i].id_status);
                    break;
                case 5:             // ATTR_CONTENT_MAP
                    // The content map count goes first, then each lot id and substrate pair is put
                    // at its position j.
                    dsh_lib.DshMakeTCACT_PARA (ref para, ca_info.list[i].attr_index,
                            ca_info.list[i].content_map.count);
                    for (int j = 0; j < ca_info.list[i].content_map.count; j++) {
                        ret = dsh_lib.DshPutTCACT_CONTENT (ref para, j, 
                                    ca_info.list[i].content_map.lotid_list[j], 
                                    ca_info.list[i].content_map.subst_list[j]);
                    }
                    break;
                case 6:             // ATTR_CURRENT_ZONE
                    dsh_lib.DshMakeTCACT_PARA (ref para, ca_info.list[i].attr_index,
                            ca_info.list[i].location);
                    break;
                case 7:             // PRILAVEL_ATTR_SUBSTRATE_LIST
                    dsh_lib.DshMakeTCACT_PARA (ref para, ca_info.list[i].attr_index,
                            ca_info.list[i].slot_map.count);
                    for (int j = 0; j < ca_info.list[i].slot_map.count; j++) {
                        ret = dsh_lib.DshPutTCACT_SLOT_INFO (ref para, j,
                            ca_info.list[i].slot_map.slotid_list[j]);
                    }
                    break;
                case 8:             // ATTR_MAP_STATUS
                    dsh_lib.DshMakeTCACT_PARA (ref para, ca_info.list[i].attr_index,
                            ca_info.list[i].map_status);
                    break;
                case 9:             // ATTR_NUM_SUBSTRS
                    dsh_lib.DshMakeTCACT_PARA (ref para, ca_info.list[i].attr_index,
                            ca_info.list[i].subst_count);
                    break;
                case 10:            // ATTR_USAGE
                    dsh_lib.DshMakeTCACT_PARA (ref para, ca_info.list[i].attr_index,
                            ca_info.list[i].usage);
                    break;
                default:
                    break;
                }
                // ret is set only by the content and slot loops and keeps the last put's result; a
                // negative value stops before that entry is added and is returned to the sender.
                if (ret < 0) break;
                dsh_lib.DshAddTCACT_INFO (ref cinfo, ref para);
                
            }
            return ret;
        }
    }
}
