/*
 * Asks a GEM instance for its free project space, either asynchronously through callback_S16F21 or
 * by blocking in send_wait, which returns the value in prjspace. Unlike the other senders, this
 * one marshals its context straight into CoTaskMem. The context carries no response object, only
 * the callback and the caller's value.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
	public class PrilavelS16F21Send : IDisposable
	{
		/// <summary>
		/// Static so the delegate passed to native code is not collected while a reply is pending.
		/// </summary>
		private static prilavel_api.CallbackS16F21Ptr cback_s16f21 = new prilavel_api.CallbackS16F21Ptr(callback_S16F21);
		public struct TS16F21_attr_save
		{
			public IntPtr erinfo;
			public UInt32 upara;
			public PrilavelCallback.callback_s16f21 callback;
		}

		/* GEM 인스턴스번호 */
		public int eqid = 0;
		private bool disposed = false;		//소멸여부

		public PrilavelS16F21Send()
		{
			new_up();
		}

		public PrilavelS16F21Send(int eqid)
		{
			this.eqid = eqid;
			new_up();
		}

		~PrilavelS16F21Send()
		{
			Dispose();
			PrilavelDebug.OutLogN(97, -1);
		}

		public void Dispose()		// implements IDisposable.Dispose
		{
			if (!disposed)
			{
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(97, 0);
			}
		}

		private void new_up()
		{
			PrilavelDebug.OutLogN(97, 1);
		}

		public static void reset_count()
		{
			PrilavelDebug.reset_trace_count(97);
		}

		public static int get_trace_count(ref int nc, ref int dc, ref int fc)
		{
			return PrilavelDebug.get_trace_count(97, ref nc, ref dc, ref fc);
		}

        /* Project 여유볼륨 */
		public int send(ref int prjspace, PrilavelCallback.callback_s16f21 callback, UInt32 upara)
		{
			return send_S16F21(ref prjspace, callback, upara);
		}

        /* Project 여유볼륨 ACK */
		public int send_S16F21(ref int prjspace, PrilavelCallback.callback_s16f21 callback, UInt32 upara)
		{
            TS16F21_attr_save attr_save = new TS16F21_attr_save();
            attr_save.callback = callback;
            attr_save.upara = upara;

            /* TS16F21_attr_save 구조체 메모리 할당 */
            IntPtr attr_ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(attr_save));
            // The context is copied into CoTaskMem because native code holds only the pointer. It
            // is freed here if the send fails, and otherwise in callback_S16F21.
            Marshal.StructureToPtr(attr_save, attr_ptr, false);

            int ret = prilavel_api.GemSendS16F21(eqid, ref prjspace, cback_s16f21, attr_ptr);
            if (ret < 0) Marshal.FreeCoTaskMem(attr_ptr);
            return ret;
        }

        /* Project 여유볼륨 응답 콜백 함수 */
        private static int callback_S16F21(int eqid, int end_status, ref int space, IntPtr save_ptr)
		{
            // Restored with PtrToStructure to match the StructureToPtr in send_S16F21; the space
            // value is passed to the user callback unchanged.
            TS16F21_attr_save attr_save = (TS16F21_attr_save)Marshal.PtrToStructure(save_ptr, typeof(TS16F21_attr_save));

            // The user callback runs whatever the status, so a failed request is reported too.
            attr_save.callback(eqid, end_status, ref space, attr_save.upara);

            // Freed with FreeCoTaskMem, matching how send_S16F21 allocated it.
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }

        /* Project 여유볼륨 ACK(대기) */
        public int send_wait(ref int prjspace)
		{
            // No callback and no context: the native call writes the result into prjspace, and its
            // return code is passed back as is.
            int ret = prilavel_api.GemSendS16F21(eqid, ref prjspace, (prilavel_api.CallbackS16F21Ptr)null, IntPtr.Zero);
            return ret;
        }
	}
}
