/*
 * Holds report ids, each with its variable ids, and sends them to equipment eqid through
 * GemSendS2F33. Both send paths copy the list into the native trp_list with dsh_lib, send it, and
 * free trp_list afterwards. send_s2f33 stores the caller's callback and upara in unmanaged memory
 * and passes that block with the static cback_s2f33; callback_S2F33 reads it back, invokes the
 * caller's callback and frees the block. send_wait passes no callback and no block.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
//--------------------------------------------------------------------
//  PrilavelS2F33Send
//--------------------------------------------------------------------

    public class DshS2F33Send : IDisposable
    {
        public PrilavelRpVList []list;
        public int eqid;
        public int count;
        
        /// <summary>
        /// Shared by both send paths; it is initialised at the start of each send and freed at its
        /// end.
        /// </summary>
        private TRP_LIST trp_list = new TRP_LIST();
        private bool disposed = false;
        
        public DshS2F33Send() {
            new_up();
        }

        public DshS2F33Send(int eqid) {
            this.eqid = eqid;
            new_up();
        }

        ~DshS2F33Send() {
            Dispose();
            PrilavelDebug.OutLogN(117, -1);
        }

        public void Dispose() {
            if (!disposed) {
                for (int i = 0; i < count; i++) {
                    list[i].Dispose();
                }
                Array.Resize<PrilavelRpVList> (ref list, 0);
                count = 0;
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(117, 0);
            }
        }

        private void new_up() {
            PrilavelDebug.OutLogN(117, 1);
        }

        public static void reset_count() {
            PrilavelDebug.reset_trace_count(117);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
            return PrilavelDebug.get_trace_count(117, ref nc, ref dc, ref fc);
        }


        public void clear() {
            // Empties each report's variable list and drops the array, without disposing the
            // PrilavelRpVList objects.
            for (int i = 0; i < count; i++) {
                list[i].clear();
            }
            Array.Resize<PrilavelRpVList> (ref list, 0);
            count = 0;
        }
        
        public void add_rpid(uint rpid) {
            Array.Resize<PrilavelRpVList>(ref list, count+1);
            list[count++] = new PrilavelRpVList(rpid);
        }

        public int add_vid(int index, uint vid) {
            // Only an index at or past count is refused; the vid is appended to that report's
            // list.
            if (index >= count) return(-1);
            list[index].add_vid(vid);
            return(0);
        }

        public int send(ref int drack, PrilavelCallback.callback_s2f33 callback, 
                        uint upara) {
            return send_s2f33(ref drack, callback, upara);
        }

        public int send_s2f33(ref int drack, PrilavelCallback.callback_s2f33 callback, uint upara) {

            TS2F33_attr_save save;
            save = new TS2F33_attr_save();
            save.callback = callback;
            save.upara = upara;

            // The block holds the marshalled struct followed by one extra pointer slot; e.g. on a
            // 64-bit process a 16-byte struct gives a 24-byte block with the save_attr handle at
            // offset 16.
            IntPtr save_ptr = Marshal.AllocCoTaskMem (Marshal.SizeOf(save) + IntPtr.Size);
            Marshal.StructureToPtr(save, save_ptr, false);
            // The handle is stored at the end so callback_S2F33, or the failure path below, can
            // read it back and pass it to free_attr.
            Marshal.WriteIntPtr(save_ptr, Marshal.SizeOf(save), DshLib.save_attr(save.callback));

            dsh_lib.DshInitTRP_LIST (ref trp_list, count);
            if (count > 0) {
                for (int i = 0; i < count; i++) {
                    dsh_lib.DshInitTRP_LINK (ref trp_list, i, 
                                    list[i].rpid, list[i].count);
                    for (int j = 0; j < list[i].count; j++) {
                        dsh_lib.DshAddTRP_LINK (ref trp_list, i, list[i].v_list[j]);
                    }
                }
            }
            // The library gets the static cback_s2f33 and save_ptr; on a non-negative result the
            // block is released inside callback_S2F33.
            int ret = prilavel_api.GemSendS2F33(eqid, ref trp_list, ref drack, 
                        cback_s2f33, save_ptr);

            // On a negative result the handle and the block are released here instead.
            if (ret < 0) { DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(save))); Marshal.FreeCoTaskMem(save_ptr); }
            dsh_lib.DshFreeTRP_LIST(ref trp_list);
            return ret;            
        }

        public struct TS2F33_attr_save
        {
            public uint upara;
            public PrilavelCallback.callback_s2f33 callback;
        }

        /// <summary>
        /// Kept in a static field so the delegate handed to native code stays referenced for the
        /// life of the type.
        /// </summary>
        private static prilavel_api.CallbackS2F33Ptr cback_s2f33 =
                    new prilavel_api.CallbackS2F33Ptr(callback_S2F33);

        private static int callback_S2F33(int eqid, int end_status, 
                        ref int drack, IntPtr save_ptr) {
            TS2F33_attr_save save = (TS2F33_attr_save) Marshal.PtrToStructure(
                                save_ptr, typeof(TS2F33_attr_save));
            
            // The saved struct is read before anything is freed, and the caller's callback runs
            // before the handle and block are released.
            save.callback.Invoke (eqid, end_status, ref drack, save.upara);
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS2F33_attr_save))));
            Marshal.FreeCoTaskMem (save_ptr);
            return 0;
        }

        public int send_wait(ref int drack) {
            dsh_lib.DshInitTRP_LIST (ref trp_list, count);
            if (count > 0) {
                for (int i = 0; i < count; i++) {
                    dsh_lib.DshInitTRP_LINK (ref trp_list, i, 
                                    list[i].rpid, list[i].count);
                    for (int j = 0; j < list[i].count; j++) {
                        dsh_lib.DshAddTRP_LINK (ref trp_list, i, list[i].v_list[j]);
                    }
                }
            }
            // A null callback and IntPtr.Zero mean no saved block is created, so nothing needs
            // freeing afterwards except trp_list.
            int ret = prilavel_api.GemSendS2F33(eqid, ref trp_list, ref drack, null, 
                                            IntPtr.Zero);
            dsh_lib.DshFreeTRP_LIST(ref trp_list);
            return ret;            
        }
    }
}
