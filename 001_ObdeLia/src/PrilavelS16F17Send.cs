/*
 * Sends a list of project IDs to be removed from a GEM instance and collects the acknowledgement
 * in a DshS16MultiPrjRsp. Callers fill the public DshPrjIdList, then call send to get the reply
 * asynchronously, or send_wait to block for it. Both paths copy the IDs into a native
 * TPRJ_DEQ_INFO and free it once the native send returns. The asynchronous path stores its context
 * in unmanaged memory. callback_S16F17 restores that context, fills the response, calls the user
 * callback and frees both buffers.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
	public class PrilavelS16F17Send : IDisposable
	{
		/// <summary>
		/// Kept in a static field so the delegate passed to native code stays reachable while
		/// replies can still come back.
		/// </summary>
		private static prilavel_api.CallbackS16F17Ptr cback_s16f17 = new prilavel_api.CallbackS16F17Ptr(callback_S16F17);
		/// <summary>
		/// Context passed through native code as an opaque pointer. It is created in send_S16F17
		/// and released only in callback_S16F17 or after a failed send.
		/// </summary>
		public struct TS16F17_attr_save
		{
			public DshS16MultiPrjRsp rsp_info;
			public UInt32 upara;
			public IntPtr erptr;
			public PrilavelCallback.callback_s16f17 callback;
		}

		/// <summary>
		/// IDs to send; both send paths read list.count entries from list.list.
		/// </summary>
		public DshPrjIdList list;

		/* GEM 인스턴스번호 */
		public int eqid = 0;
		private bool disposed = false;		//소멸여부

		public PrilavelS16F17Send()
		{
			new_up();
			list = new DshPrjIdList();
		}

		public PrilavelS16F17Send(int eqid)
		{
			this.eqid = eqid;
			list = new DshPrjIdList();
			new_up();
		}

		~PrilavelS16F17Send()
		{
			Dispose();
			PrilavelDebug.OutLogN(94, -1);
		}

		public void Dispose()		// implements IDisposable.Dispose
		{
			if (!disposed)
			{
				// The list is disposed and set to null here, so sends must happen before Dispose.
				if (list != null) list.Dispose();
				list = null;

				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(94, 0);
			}
		}

		private void new_up()
		{
			PrilavelDebug.OutLogN(94, 1);
		}

		public static void reset_count()
		{
			PrilavelDebug.reset_trace_count(94);
		}

		public static int get_trace_count(ref int nc, ref int dc, ref int fc)
		{
			return PrilavelDebug.get_trace_count(94, ref nc, ref dc, ref fc);
		}

        /* Project 제거 목록 전송하기 */
		public int send(ref DshS16MultiPrjRsp rsp_info, PrilavelCallback.callback_s16f17 callback, UInt32 upara)
		{
			return send_S16F17(ref rsp_info, callback, upara);
		}

        /* Project 제거 ACK를 전송하기 */
		public int send_S16F17(ref DshS16MultiPrjRsp rsp_info, PrilavelCallback.callback_s16f17 callback, UInt32 upara)
		{
            // Clearing rsp_info first keeps the reply from being added to earlier results.
            rsp_info.clear();

            int ret = 0;
            TPRJ_DEQ_INFO prj_info = new TPRJ_DEQ_INFO();
            // Sized for list.count IDs. With an empty list the loop is skipped, ret stays 0 and an
            // empty removal request is sent.
            dsh_lib.DshInitTPRJ_DEQ_INFO(ref prj_info, list.count);

            for (int i = 0; i < list.count; i++)
            {
                ret = dsh_lib.DshAddTPRJ_DEQ_INFO(ref prj_info, list.list[i]);
                if (ret < 0)
                {
                    break;
                }
            }

            // A failed add frees the partly filled structure and returns -1 rather than the native
            // code.
            if (ret < 0)
            {
                dsh_lib.DshFreeTPRJ_DEQ_INFO(ref prj_info);
                return -1;
            }

            TS16F17_attr_save attr_save = new TS16F17_attr_save();
            attr_save.callback = callback;
            attr_save.upara = upara;
            attr_save.rsp_info = rsp_info;

            /* TPRJ_ERR_INFO 구조체 메모리 할당 */
            TPRJ_ERR_INFO err_info = new TPRJ_ERR_INFO();
            // Unmanaged error buffer for the reply. It lives until callback_S16F17 frees it, or is
            // freed below if the send fails.
            attr_save.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(err_info));
            Marshal.StructureToPtr(err_info, attr_save.erptr, false);

            /* TS16F17_attr_save 구조체 메모리 할당 */
            IntPtr attr_ptr = DshLib.save_attr(attr_save);

            // The request structure is freed right after the send returns, whatever the result;
            // only the two context buffers wait for the callback.
            ret = prilavel_api.GemSendS16F17(eqid, ref prj_info, attr_save.erptr, cback_s16f17, attr_ptr);
            dsh_lib.DshFreeTPRJ_DEQ_INFO(ref prj_info);
            if (ret < 0)
            {
                Marshal.FreeCoTaskMem(attr_save.erptr);
                DshLib.free_attr(attr_ptr);
            }
            return ret;
        }

        /* Project 제거 ACK 응답에 대한 콜백 함수 */
        private static int callback_S16F17(int eqid, int end_status, ref TPRJ_ERR_INFO einfo, IntPtr save_ptr)
		{
            // Restores the context that send_S16F17 saved.
            TS16F17_attr_save attr_save = (TS16F17_attr_save)DshLib.load_attr(save_ptr);

            // Parses only when end_status is non-negative; otherwise the user callback receives
            // the cleared rsp_info.
            if (end_status >= 0)
            {
                attr_save.rsp_info.set_acka(einfo.acka);
                int prj_count;
                if (einfo.prj_count > 0)
                {
                    // prj_list holds prj_count pointers to ANSI strings, and each string is added
                    // to rsp_info in order.
                    IntPtr[] lpstr = new IntPtr[einfo.prj_count];

                    Marshal.Copy(einfo.prj_list, lpstr, 0, einfo.prj_count);
                    for (int i = 0; i < einfo.prj_count; i++)
                    {
                        attr_save.rsp_info.add_prjid(Marshal.PtrToStringAnsi(lpstr[i]));
                    }
                }

                prj_count = einfo.err_count;
                attr_save.rsp_info.set_err_count(prj_count);
                PrilavelObjError.copy_err_list(einfo.err_list, ref attr_save.rsp_info.err_list, prj_count);

                /* TPRJ_ERR_INFO 구조체 해제하기 */
                dsh_lib.DshFreeTPRJ_ERR_INFO(ref einfo);
            }

            // The user callback runs before the buffers are freed, so it can still read rsp_info;
            // save_ptr is invalid afterwards.
            attr_save.callback(eqid, end_status, ref attr_save.rsp_info, attr_save.upara);

            Marshal.FreeCoTaskMem(attr_save.erptr);
            DshLib.free_attr(save_ptr);
            return 0;
		}

		/* Project 제거 목록 전송하기(대기) */
		public int send_wait(ref DshS16MultiPrjRsp rsp_info)
		{
            // Blocking form with no callback and no context; the native call fills err_info in
            // place.
            rsp_info.clear();

            int ret = 0;
            TPRJ_DEQ_INFO prj_info = new TPRJ_DEQ_INFO();
            dsh_lib.DshInitTPRJ_DEQ_INFO(ref prj_info, list.count);

            for (int i = 0; i < list.count; i++)
            {
                ret = dsh_lib.DshAddTPRJ_DEQ_INFO(ref prj_info, list.list[i]);
                if (ret < 0)
                {
                    break;
                }
            }

            if (ret < 0)
            {
                dsh_lib.DshFreeTPRJ_DEQ_INFO(ref prj_info);
                return -1;
            }

            /* TPRJ_ERR_INFO 구조체 메모리 할당 */
            TPRJ_ERR_INFO err_info = new TPRJ_ERR_INFO();

            /* Project 제거 ACK 전송 */
            ret = prilavel_api.GemSendS16F17(eqid, ref prj_info, ref err_info, (prilavel_api.CallbackS16F17Ptr)null, IntPtr.Zero);
            // On a negative result rsp_info is returned only cleared. Otherwise the reply is
            // parsed and its native memory freed before returning.
            dsh_lib.DshFreeTPRJ_DEQ_INFO(ref prj_info);
            if (ret < 0)
            {
                return ret;
            }


            rsp_info.set_acka(err_info.acka);
            int prj_count;
            if (err_info.prj_count > 0)
            {
                IntPtr[] lpstr = new IntPtr[err_info.prj_count];

                Marshal.Copy(err_info.prj_list, lpstr, 0, err_info.prj_count);
                for (int i = 0; i < err_info.prj_count; i++)
                {
                    rsp_info.add_prjid(Marshal.PtrToStringAnsi(lpstr[i]));
                }
            }

            prj_count = err_info.err_count;
            rsp_info.set_err_count(prj_count);
            PrilavelObjError.copy_err_list(err_info.err_list, ref rsp_info.err_list, prj_count);

            /* TPRJ_ERR_INFO 구조체 해제하기 */
            dsh_lib.DshFreeTPRJ_ERR_INFO(ref err_info);

            return ret;
        }
	}
}
