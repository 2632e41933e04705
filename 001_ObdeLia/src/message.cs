/*
 * Sends terminal messages and answers terminal and object-job requests over prilavel_api and
 * dsh_lib. Each Send class has an asynchronous send, which packs the caller's callback and upara
 * into a co-task block for the native layer. A static callback later unpacks that block, forwards
 * the values and frees it. Each Send class also has send_wait paths that pass no callback. Each
 * Response class builds a reply into its own DshMessage over a private byte buffer, sends it with
 * DshResponseSxFy using the shared callback_def.cback_rsp, and then calls DshEngine.wait_rsp_sent
 * for that transaction. Each disposable class logs construction, Dispose and finalization under
 * its own trace code.
 */
namespace ObdeLia
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Holds one response callback shared by every Response class below; the static field keeps its
    /// delegate reachable, so the pointer given to native code stays valid.
    /// </summary>
    public class callback_def
    {
        public static prilavel_api.CallbackSendResponse cback_rsp = new prilavel_api.CallbackSendResponse(callback_def.callback);

        /// <summary>
        /// Frees the message rmsg it is handed and always returns 0.
        /// </summary>
        public static int callback(int eqid, ref DshMessage rmsg)
        {
            dsh_lib.DshFreeMsg(ref rmsg);
            return 0;
        }
    }

    public class DshS10F1Send : IDisposable
    {
        /// <summary>
        /// Used by send and by the one-argument send_wait; the constructors store a new DshTermMsg
        /// built from the given tid and text, not the caller's object.
        /// </summary>
        public DshTermMsg t_info;
        public int eqid = 0;
        private bool disposed = false;
        /// <summary>
        /// One static delegate serves every instance, and the per-send state travels in the
        /// save_ptr block. The static reference keeps the delegate alive while native code may call
        /// it.
        /// </summary>
        private static prilavel_api.CallbackS10F1Ptr cback_s10f1 = new prilavel_api.CallbackS10F1Ptr(DshS10F1Send.callback_S10F1);

        public DshS10F1Send()
        {
            this.new_up();
        }

        public DshS10F1Send(DshTermMsg info)
        {
            this.t_info = new DshTermMsg(info.tid, info.text);
            this.new_up();
        }

        public DshS10F1Send(int eqid)
        {
            this.eqid = eqid;
            this.new_up();
        }

        public DshS10F1Send(int eqid, ref DshTermMsg info)
        {
            this.eqid = eqid;
            this.t_info = new DshTermMsg(info.tid, info.text);
            this.new_up();
        }

        ~DshS10F1Send()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(0x44, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(0x44, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(0x44, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(0x44);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(0x44, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Forwards to send_s10f1 unchanged.
        /// </summary>
        public int send(ref int ackc10, PrilavelCallback.callback_s10f1 callback, uint upara)
        {
            return this.send_s10f1(ref ackc10, callback, upara);
        }

        /// <summary>
        /// Returns the native send code. On a negative code the block is freed here; otherwise it
        /// is left for callback_S10F1 to free.
        /// </summary>
        public int send_s10f1(ref int ackc10, PrilavelCallback.callback_s10f1 callback, uint upara)
        {
            TS10F1_attr_save save;
            save = new TS10F1_attr_save();
            int ret = 0;
            save.callback = callback;
            save.upara = upara;
            // Sized for the marshaled TS10F1_attr_save plus one pointer slot; in a 64-bit process
            // that is 16 bytes for the struct (4-byte upara, 4 bytes padding, 8-byte function
            // pointer) plus 8 for the slot.
            IntPtr destination = Marshal.AllocCoTaskMem(Marshal.SizeOf(save) + IntPtr.Size);
            // Marshaling a delegate field this way stores a function pointer, not a GC reference,
            // so a GC handle to the callback is kept after the struct until the reply arrives.
            Marshal.StructureToPtr(save, destination, false);
            // The slot sits at offset SizeOf(save), the same offset from which the failure path
            // and callback_S10F1 read the handle back.
            Marshal.WriteIntPtr(destination, Marshal.SizeOf(save), DshLib.save_attr(save.callback));
            ret = prilavel_api.GemSendS10F1(this.eqid, this.t_info.tid, this.t_info.text, ref ackc10, cback_s10f1, destination);
            // On a negative return the handle and block are released here, since the only other
            // release is in callback_S10F1.
            if (ret < 0)
            {
                DshLib.free_attr(Marshal.ReadIntPtr(destination, Marshal.SizeOf(save)));
                Marshal.FreeCoTaskMem(destination);
            }
            return ret;
        }

        /// <summary>
        /// Rebuilding the struct from save_ptr turns the stored function pointer back into a
        /// delegate. The caller's callback then gets the original upara, and afterwards the handle
        /// and block are released, so save_ptr must not be used after this returns.
        /// </summary>
        private static int callback_S10F1(int eqid, int end_status, ref int ackc10, IntPtr save_ptr)
        {
            TS10F1_attr_save save = (TS10F1_attr_save) Marshal.PtrToStructure(save_ptr, typeof(TS10F1_attr_save));
            save.callback(eqid, end_status, ref ackc10, save.upara);
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS10F1_attr_save))));
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }

        /// <summary>
        /// Sends the given tid and text instead of t_info, with a null callback and no block, so
        /// nothing is allocated that needs freeing.
        /// </summary>
        public int send_wait(int tid, string text, ref int ackc10)
        {
            return prilavel_api.GemSendS10F1(this.eqid, tid, text, ref ackc10, null, IntPtr.Zero);
        }

        public int send_wait(ref int ackc10)
        {
            return prilavel_api.GemSendS10F1(this.eqid, this.t_info.tid, this.t_info.text, ref ackc10, null, IntPtr.Zero);
        }

        /// <summary>
        /// Field order and types fix the layout that send_s10f1 writes and callback_S10F1 reads;
        /// both use SizeOf of this struct to find the handle slot, so changing it moves that offset
        /// for both.
        /// </summary>
        public struct TS10F1_attr_save
        {
            public uint upara;
            public PrilavelCallback.callback_s10f1 callback;
        }
    }

    public class DshS10F2Response : IDisposable
    {
        public int eqid;
        /// <summary>
        /// Reused by every response call on this instance; DshSetupMsgForSend sets it up again each
        /// time over text_ptr.
        /// </summary>
        private DshMessage prmsg = new DshMessage();
        /// <summary>
        /// Buffer of 0x20 bytes, the same size passed to DshSetupMsgForSend as capacity.
        /// </summary>
        private byte[] text_ptr;
        private bool disposed = false;

        public DshS10F2Response()
        {
            this.text_ptr = new byte[0x20];
            this.new_up();
        }

        public DshS10F2Response(int eqid)
        {
            this.text_ptr = new byte[0x20];
            this.eqid = eqid;
            this.new_up();
        }

        ~DshS10F2Response()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(0x45, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(0x45, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(0x45, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(0x45);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(0x45, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// trid identifies the request being answered. The reply carries one item built from ackc10
        /// with format code 8 and count 1, and callback_def.cback_rsp is handed over to receive the
        /// message afterwards.
        /// </summary>
        public int response(uint trid, int ackc10)
        {
            dsh_lib.DshSetupMsgForSend(ref this.prmsg, 10, 2, 0, this.text_ptr, 0x20);
            HSMS.D_PutItem(ref this.prmsg, 8, ref ackc10, 1);
            int ret = dsh_lib.DshResponseSxFy(this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);
            // Called even when DshResponseSxFy fails, since ret is not checked first; the method
            // returns the send result, not the wait's.
            DshEngine.wait_rsp_sent(trid);
            return ret;
        }
    }

    public class DshS10F3Send : IDisposable
    {
        public DshTermMsg t_info;
        public int eqid = 0;
        private bool disposed = false;
        /// <summary>
        /// Same role as the static delegate in DshS10F1Send: the static reference keeps it alive
        /// for native calls.
        /// </summary>
        private static prilavel_api.CallbackS10F3Ptr cback_s10f3 = new prilavel_api.CallbackS10F3Ptr(DshS10F3Send.callback_S10F3);

        public DshS10F3Send()
        {
            this.new_up();
        }

        public DshS10F3Send(DshTermMsg info)
        {
            this.t_info = new DshTermMsg(info.tid, info.text);
            this.new_up();
        }

        public DshS10F3Send(int eqid)
        {
            this.eqid = eqid;
            this.new_up();
        }

        public DshS10F3Send(int eqid, DshTermMsg info)
        {
            this.eqid = eqid;
            this.t_info = new DshTermMsg(info.tid, info.text);
            this.new_up();
        }

        ~DshS10F3Send()
        {
            this.Dispose();
            // Trace code 70 is written in decimal; it equals 0x46, the value after the 0x45 used
            // by DshS10F2Response.
            PrilavelDebug.OutLogN(70, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(70, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(70, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(70);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(70, ref nc, ref dc, ref fc);
        }

        public int send(ref int ackc10, PrilavelCallback.callback_s10f3 callback, uint upara)
        {
            return this.send_s10f3(ref ackc10, callback, upara);
        }

        /// <summary>
        /// Follows the same block layout and ownership rule as DshS10F1Send.send_s10f1, using
        /// TS10F3_attr_save and callback_S10F3.
        /// </summary>
        public int send_s10f3(ref int ackc10, PrilavelCallback.callback_s10f3 callback, uint upara)
        {
            TS10F3_attr_save save = new TS10F3_attr_save();
            int ret = 0;
            save.callback = callback;
            save.upara = upara;
            IntPtr destination = Marshal.AllocCoTaskMem(Marshal.SizeOf(save) + IntPtr.Size);
            Marshal.StructureToPtr(save, destination, false);
            Marshal.WriteIntPtr(destination, Marshal.SizeOf(save), DshLib.save_attr(save.callback));
            ret = prilavel_api.GemSendS10F3(this.eqid, this.t_info.tid, this.t_info.text, ref ackc10, cback_s10f3, destination);
            if (ret < 0)
            {
                DshLib.free_attr(Marshal.ReadIntPtr(destination, Marshal.SizeOf(save)));
                Marshal.FreeCoTaskMem(destination);
            }
            return ret;
        }

        /// <summary>
        /// Same unpack, forward and free steps as callback_S10F1; the offset read here must stay
        /// equal to the SizeOf(save) used when the slot was written.
        /// </summary>
        private static int callback_S10F3(int eqid, int end_status, ref int ackc10, IntPtr save_ptr)
        {
            TS10F3_attr_save save = (TS10F3_attr_save) Marshal.PtrToStructure(save_ptr, typeof(TS10F3_attr_save));
            save.callback(eqid, end_status, ref ackc10, save.upara);
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS10F3_attr_save))));
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }

        /// <summary>
        /// No callback and IntPtr.Zero are passed, so this path allocates nothing.
        /// </summary>
        public int send_wait(int tid, string text, ref int ackc10)
        {
            return prilavel_api.GemSendS10F3(this.eqid, tid, text, ref ackc10, null, IntPtr.Zero);
        }

        public int send_wait(ref int ackc10)
        {
            return prilavel_api.GemSendS10F3(this.eqid, this.t_info.tid, this.t_info.text, ref ackc10, null, IntPtr.Zero);
        }

        public struct TS10F3_attr_save
        {
            public uint upara;
            public PrilavelCallback.callback_s10f3 callback;
        }
    }

    public class DshS10F4Response : IDisposable
    {
        public int eqid;
        private DshMessage prmsg = new DshMessage();
        private byte[] text_ptr;
        private bool disposed = false;

        public DshS10F4Response()
        {
            // 0x22 bytes here versus 0x20 in the S10F2 and S10F6 replies; response passes the same
            // number as capacity.
            this.text_ptr = new byte[0x22];
            this.new_up();
        }

        public DshS10F4Response(int eqid)
        {
            this.text_ptr = new byte[0x22];
            this.eqid = eqid;
            this.new_up();
        }

        ~DshS10F4Response()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(0x47, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(0x47, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(0x47, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(0x47);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(0x47, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Same steps as DshS10F2Response.response, with function 4 and this buffer's size.
        /// </summary>
        public int response(uint trid, int ackc10)
        {
            dsh_lib.DshSetupMsgForSend(ref this.prmsg, 10, 4, 0, this.text_ptr, 0x22);
            HSMS.D_PutItem(ref this.prmsg, 8, ref ackc10, 1);
            int ret = dsh_lib.DshResponseSxFy(this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);
            DshEngine.wait_rsp_sent(trid);
            return ret;
        }
    }

    public class DshS10F5Send : IDisposable
    {
        /// <summary>
        /// Multi-line terminal data; the constructors fill a new DshTermMultiMsg through the given
        /// object's copy method, so this instance holds its own object.
        /// </summary>
        public DshTermMultiMsg t_info;
        public int eqid = 0;
        private bool disposed = false;
        private static prilavel_api.CallbackS10F5Ptr cback_s10f5 = new prilavel_api.CallbackS10F5Ptr(DshS10F5Send.callback_S10F5);

        public DshS10F5Send()
        {
            this.new_up();
        }

        public DshS10F5Send(DshTermMultiMsg info)
        {
            this.t_info = new DshTermMultiMsg();
            info.copy(ref this.t_info);
            this.new_up();
        }

        public DshS10F5Send(int eqid)
        {
            this.eqid = eqid;
            this.new_up();
        }

        public DshS10F5Send(int eqid, DshTermMultiMsg info)
        {
            this.eqid = eqid;
            this.t_info = new DshTermMultiMsg();
            info.copy(ref this.t_info);
            this.new_up();
        }

        ~DshS10F5Send()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(0x48, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(0x48, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(0x48, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(0x48);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(0x48, ref nc, ref dc, ref fc);
        }

        public int send(ref int ackc10, PrilavelCallback.callback_s10f5 callback, uint upara)
        {
            return this.send_s10f5(ref ackc10, callback, upara);
        }

        /// <summary>
        /// Builds the attribute block exactly as DshS10F1Send does, then a native TTERMTEXT_INFO
        /// set up for t_info.tid and t_info.count lines.
        /// </summary>
        public int send_s10f5(ref int ackc10, PrilavelCallback.callback_s10f5 callback, uint upara)
        {
            int i;
            TS10F5_attr_save save;
            save = new TS10F5_attr_save();
            int ret = 0;
            save.callback = callback;
            save.upara = upara;
            IntPtr destination = Marshal.AllocCoTaskMem(Marshal.SizeOf(save) + IntPtr.Size);
            Marshal.StructureToPtr(save, destination, false);
            Marshal.WriteIntPtr(destination, Marshal.SizeOf(save), DshLib.save_attr(save.callback));
            TTERMTEXT_INFO ttermtext_info = new TTERMTEXT_INFO();
            dsh_lib.DshInitTTERMTEXT_INFO(ref ttermtext_info, this.t_info.tid, this.t_info.count);
            // Adds list[0] through list[count - 1] in order, so list must hold at least count
            // entries; with count 0 the loop adds nothing.
            for (i = 0; i < this.t_info.count; i++)
            {
                dsh_lib.DshAddTTERMTEXT_INFO(ref ttermtext_info, this.t_info.list[i]);
            }
            ret = prilavel_api.GemSendS10F5(this.eqid, ref ttermtext_info, ref ackc10, cback_s10f5, destination);
            // The text structure is freed right after GemSendS10F5 returns on every path; only the
            // attribute block can outlive the call.
            dsh_lib.DshFreeTTERMTEXT_INFO(ref ttermtext_info);
            if (ret < 0)
            {
                DshLib.free_attr(Marshal.ReadIntPtr(destination, Marshal.SizeOf(save)));
                Marshal.FreeCoTaskMem(destination);
            }
            return ret;
        }

        /// <summary>
        /// Same unpack, forward and free steps as callback_S10F1, with TS10F5_attr_save.
        /// </summary>
        private static int callback_S10F5(int eqid, int end_status, ref int ackc10, IntPtr save_ptr)
        {
            TS10F5_attr_save save = (TS10F5_attr_save) Marshal.PtrToStructure(save_ptr, typeof(TS10F5_attr_save));
            save.callback(eqid, end_status, ref ackc10, save.upara);
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS10F5_attr_save))));
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }

        /// <summary>
        /// Builds and frees the same text structure as send_s10f5 but passes no callback or block.
        /// </summary>
        public int send_wait(ref int ackc10)
        {
            int i;
            TTERMTEXT_INFO ttermtext_info = new TTERMTEXT_INFO();
            dsh_lib.DshInitTTERMTEXT_INFO(ref ttermtext_info, this.t_info.tid, this.t_info.count);
            for (i = 0; i < this.t_info.count; i++)
            {
                dsh_lib.DshAddTTERMTEXT_INFO(ref ttermtext_info, this.t_info.list[i]);
            }
            int ret = prilavel_api.GemSendS10F5(this.eqid, ref ttermtext_info, ref ackc10, null, IntPtr.Zero);
            dsh_lib.DshFreeTTERMTEXT_INFO(ref ttermtext_info);
            return ret;
        }

        public struct TS10F5_attr_save
        {
            public uint upara;
            public PrilavelCallback.callback_s10f5 callback;
        }
    }

    public class DshS10F6Response : IDisposable
    {
        public int eqid;
        private DshMessage prmsg = new DshMessage();
        private byte[] text_ptr;
        private bool disposed = false;

        public DshS10F6Response()
        {
            this.text_ptr = new byte[0x20];
            this.new_up();
        }

        public DshS10F6Response(int eqid)
        {
            this.text_ptr = new byte[0x20];
            this.eqid = eqid;
            this.new_up();
        }

        ~DshS10F6Response()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(0x49, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(0x49, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(0x49, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(0x49);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(0x49, ref nc, ref dc, ref fc);
        }

        public int response(uint trid, int ackc10)
        {
            // Same steps as the S10F2 reply, with function 6.
            dsh_lib.DshSetupMsgForSend(ref this.prmsg, 10, 6, 0, this.text_ptr, 0x20);
            HSMS.D_PutItem(ref this.prmsg, 8, ref ackc10, 1);
            int ret = dsh_lib.DshResponseSxFy(this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);
            DshEngine.wait_rsp_sent(trid);
            return ret;
        }
    }

    public class DshS14F10Response : IDisposable
    {
        public int eqid;
        private DshMessage prmsg = new DshMessage();
        private byte[] text_ptr;
        private bool disposed = false;

        public DshS14F10Response()
        {
            // The object and error lists are encoded into this buffer, so it is 0x1000 bytes, far
            // larger than the terminal replies.
            this.text_ptr = new byte[0x1000];
            this.new_up();
        }

        public DshS14F10Response(int eqid)
        {
            this.text_ptr = new byte[0x1000];
            this.eqid = eqid;
            this.new_up();
        }

        ~DshS14F10Response()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(0x4a, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(0x4a, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(0x4a, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(0x4a);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(0x4a, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Turns rsp_class into two native structures and encodes them into prmsg. It then sends
        /// the reply for trid and waits, and frees both structures only after that wait.
        /// </summary>
        public int response(uint trid, ref ControlJobResponse rsp_class)
        {
            dsh_lib.DshSetupMsgForSend(ref this.prmsg, 14, 10, 0, this.text_ptr, 0x1000);
            TOBJ_INFO cj_class = new TOBJ_INFO();
            TOBJ_ERR_INFO tobj_err_info = new TOBJ_ERR_INFO();
            // prepare_set fills cj_class from the job object; DshFreeTOBJ_INFO at the end releases
            // it.
            rsp_class.cj_class.prepare_set(ref cj_class);
            // objack and count set up the error list; the loop then adds errcode and errtext from
            // the first count entries of rsp_class.list, so list must hold at least that many.
            // With count 0 only objack is set.
            dsh_lib.DshInitTOBJ_ERR_INFO(ref tobj_err_info, rsp_class.objack, rsp_class.count);
            for (int i = 0; i < rsp_class.count; i++)
            {
                dsh_lib.DshPutTOBJ_ERR_INFO(ref tobj_err_info, rsp_class.list[i].errcode, rsp_class.list[i].errtext);
            }
            // Writes into prmsg and text_ptr with the same 0x1000 capacity that DshSetupMsgForSend
            // was given.
            dsh_lib.DshMakeS14F9Response(ref cj_class, ref tobj_err_info, ref this.prmsg, this.text_ptr, 0x1000);
            int ret = dsh_lib.DshResponseSxFy(this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);
            DshEngine.wait_rsp_sent(trid);
            // Both native structures are freed after the wait, whatever ret was.
            dsh_lib.DshFreeTOBJ_INFO(ref cj_class);
            dsh_lib.DshFreeTOBJ_ERR_INFO(ref tobj_err_info);
            return ret;
        }
    }

    public class DshS14F12Response : IDisposable
    {
        public int eqid;
        private DshMessage prmsg = new DshMessage();
        private byte[] text_ptr;
        private bool disposed = false;

        public DshS14F12Response()
        {
            this.text_ptr = new byte[0x1000];
            this.new_up();
        }

        public DshS14F12Response(int eqid)
        {
            this.text_ptr = new byte[0x1000];
            this.eqid = eqid;
            this.new_up();
        }

        ~DshS14F12Response()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(0x4c, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(0x4c, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(0x4c, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(0x4c);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(0x4c, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Same steps as DshS14F10Response.response except for function 12 and the
        /// DshMakeS14F11Response encoder.
        /// </summary>
        public int response(uint trid, ref ControlJobResponse rsp_class)
        {
            dsh_lib.DshSetupMsgForSend(ref this.prmsg, 14, 12, 0, this.text_ptr, 0x1000);
            TOBJ_INFO cj_class = new TOBJ_INFO();
            TOBJ_ERR_INFO tobj_err_info = new TOBJ_ERR_INFO();
            rsp_class.cj_class.prepare_set(ref cj_class);
            dsh_lib.DshInitTOBJ_ERR_INFO(ref tobj_err_info, rsp_class.objack, rsp_class.count);
            for (int i = 0; i < rsp_class.count; i++)
            {
                dsh_lib.DshPutTOBJ_ERR_INFO(ref tobj_err_info, rsp_class.list[i].errcode, rsp_class.list[i].errtext);
            }
            dsh_lib.DshMakeS14F11Response(ref cj_class, ref tobj_err_info, ref this.prmsg, this.text_ptr, 0x1000);
            int ret = dsh_lib.DshResponseSxFy(this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);
            DshEngine.wait_rsp_sent(trid);
            dsh_lib.DshFreeTOBJ_INFO(ref cj_class);
            dsh_lib.DshFreeTOBJ_ERR_INFO(ref tobj_err_info);
            return ret;
        }
    }
}
