/*
 * Sends a list of project IDs to a GEM instance through the native prilavel_api and turns the
 * acknowledgement into a DshS16MultiPrjRsp. Callers first collect IDs with add_id, which checks
 * each one against the instance. They then call send to get the reply asynchronously, or send_wait
 * to block for it. Both paths look up each stored ID's project info, build one native project list
 * and release it once the native send returns. The asynchronous path keeps its callback, user
 * value and error buffer in unmanaged memory, and callback_S16F15 unpacks, reports and frees them
 * when the reply arrives.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
	public class PrilavelS16F15Send : IDisposable
	{
		/// <summary>
		/// Held in a static field so the delegate handed to native code stays reachable while
		/// replies may still arrive; every asynchronous send on this class passes this same
		/// instance.
		/// </summary>
		private static prilavel_api.CallbackS16F15Ptr cback_s16f15 = new prilavel_api.CallbackS16F15Ptr(callback_S16F15);
		/// <summary>
		/// Context carried across the asynchronous call: the response object to fill, the caller's
		/// value, the unmanaged error buffer and the user callback. send_S16F15 packs it and
		/// callback_S16F15 unpacks it.
		/// </summary>
		public struct TS16F15_attr_save
		{
			public DshS16MultiPrjRsp rsp_info;
			public UInt32 upara;
			public IntPtr erptr;
			public PrilavelCallback.callback_s16f15 callback;
		}

		/// <summary>
		/// Number of used entries in id_list; add_id and clear keep it equal to the array length.
		/// </summary>
		public int count;
		public string[] id_list;

		/* GEM 인스턴스번호 */
		public int eqid = 0;
		private bool disposed = false;		//소멸여부

		public PrilavelS16F15Send()
		{
			new_up();
		}

		public PrilavelS16F15Send(int eqid)
		{
			this.eqid = eqid;
			new_up();
		}

		/// <summary>
		/// Dispose has already suppressed finalization, so this finalizer runs only for instances
		/// that were never disposed.
		/// </summary>
		~PrilavelS16F15Send()
		{
			Dispose();
			PrilavelDebug.OutLogN(92, -1);
		}

		public void Dispose()		// implements IDisposable.Dispose
		{
			if (!disposed)
			{
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(92, 0);
			}
		}

		private void new_up()
		{
			PrilavelDebug.OutLogN(92, 1);
		}

		public static void reset_count()
		{
			PrilavelDebug.reset_trace_count(92);
		}

		/// <summary>
		/// Reads the counters kept under this class's trace slot, the same slot that new_up,
		/// Dispose and the finalizer log to.
		/// </summary>
		public static int get_trace_count(ref int nc, ref int dc, ref int fc)
		{
			return PrilavelDebug.get_trace_count(92, ref nc, ref dc, ref fc);
		}

        /* Project 지우기 */
        public void clear()
		{
            // Resets to an empty array rather than null, so count and the array length both become
            // zero.
            count = 0;
            Array.Resize(ref id_list, 0);
		}

        /* Project ID 추가하기 */
        public int add_id(string prjid)
		{
            // An ID is stored only if the instance can resolve it. The index found in fidx is not
            // kept, and a negative result is returned unchanged with the list untouched.
            int fidx = 0;
            int ret;

            ret = prilavel_api.GemGetPrjIdIndex(eqid, prjid, ref fidx);
            if (ret < 0) return ret;

            // Grows the array by one on each call: with count 2 it becomes length 3, prjid lands
            // at index 2 and count becomes 3. Array.Resize also creates the array when id_list is
            // still null.
            Array.Resize(ref id_list, count + 1);
            id_list[count++] = prjid;
            return 0;
        }

        /* Project 목록 전송하기 */
        public int send(ref DshS16MultiPrjRsp rsp_info, PrilavelCallback.callback_s16f15 callback, UInt32 upara)
		{
            return send_S16F15(ref rsp_info, callback, upara);
        }

        /* Project 생성(목록) ACK를 전송하기 */
        public int send_S16F15(ref DshS16MultiPrjRsp rsp_info, PrilavelCallback.callback_s16f15 callback, UInt32 upara)
        {
            // Earlier contents of rsp_info are cleared first so the reply never mixes with older
            // data.
            rsp_info.clear();

            int ret = 0;
            TPRJ_LIST prj_list = new TPRJ_LIST();
            // With count zero the loop never runs, ret stays 0 and an empty list is sent.
            dsh_lib.DshInitTPRJ_LIST(ref prj_list, count);

            for (int i = 0; i < count; i++)
            {
                TPRJ_INFO prj_info = new TPRJ_INFO();
                ret = prilavel_api.GemGetPrjInfo(eqid, id_list[i], ref prj_info);
                if (ret < 0)
                {
                    break;
                }

                ret = dsh_lib.DshAddTPRJ_LIST(ref prj_list, ref prj_info);
                // Each project's info is released right after the add, whether the add succeeded
                // or not.
                dsh_lib.DshFreeTPRJ_INFO(ref prj_info);
                if (ret < 0)
                {
                    break;
                }
            }

            // A failure in lookup or add frees the partly built list and returns -1 instead of the
            // native error code.
            if (ret < 0)
            {
                dsh_lib.DshFreeTPRJ_LIST(ref prj_list);
                return -1;
            }

            TS16F15_attr_save attr_save = new TS16F15_attr_save();
            attr_save.callback = callback;
            attr_save.upara = upara;
            attr_save.rsp_info = rsp_info;

            /* TPRJ_ERR_INFO 구조체 메모리 할당 */
            TPRJ_ERR_INFO err_info = new TPRJ_ERR_INFO();
            // The error buffer is allocated in unmanaged memory so it outlives this call; after a
            // successful send, callback_S16F15 frees it.
            attr_save.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(err_info));
            Marshal.StructureToPtr(err_info, attr_save.erptr, false);

            /* TS16F15_attr_save 구조체 메모리 할당 */
            IntPtr attr_ptr = DshLib.save_attr(attr_save);

            // The project list is released as soon as the native send returns, whatever the
            // result. On a negative result both unmanaged buffers are freed here; otherwise they
            // stay alive until callback_S16F15 frees them.
            ret = prilavel_api.GemSendS16F15(eqid, ref prj_list, attr_save.erptr, cback_s16f15, attr_ptr);
            dsh_lib.DshFreeTPRJ_LIST(ref prj_list);
            if (ret < 0)
            {
                Marshal.FreeCoTaskMem(attr_save.erptr);
                DshLib.free_attr(attr_ptr);
            }
            return ret;
        }

        /* Project 생성(목록) ACK 응답에 대한 콜백 함수 */
        private static int callback_S16F15(int eqid, int end_status, ref TPRJ_ERR_INFO einfo, IntPtr save_ptr)
        {
            // Recovers the context that send_S16F15 saved behind save_ptr.
            TS16F15_attr_save attr_save = (TS16F15_attr_save)DshLib.load_attr(save_ptr);

            // Reply data is read only for a non-negative end status. On a negative status rsp_info
            // stays as cleared, and the user callback still runs.
            if (end_status >= 0)
            {
                attr_save.rsp_info.set_acka(einfo.acka);
                int prj_count;
                if (einfo.prj_count > 0)
                {
                    // prj_list is read as an array of ANSI string pointers: with prj_count 3,
                    // three pointers are copied and their strings are added in order.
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

            // The user callback runs before the unmanaged buffers are released, and the saved
            // handle is freed last, so save_ptr must not be used after this method returns.
            attr_save.callback(eqid, end_status, ref attr_save.rsp_info, attr_save.upara);

            Marshal.FreeCoTaskMem(attr_save.erptr);
            DshLib.free_attr(save_ptr);
            return 0;
        }

        /* Project 목록 전송하기(대기) */
        public int send_wait(ref DshS16MultiPrjRsp rsp_info)
        {
            // Synchronous form. It builds the same list but passes no callback, and the native
            // call fills a local err_info directly, so nothing outlives the call.
            rsp_info.clear();

            int ret = 0;
            TPRJ_LIST prj_list = new TPRJ_LIST();
            dsh_lib.DshInitTPRJ_LIST(ref prj_list, count);

            for (int i = 0; i < count; i++)
            {
                TPRJ_INFO prj_info = new TPRJ_INFO();
                ret = prilavel_api.GemGetPrjInfo(eqid, id_list[i], ref prj_info);
                if (ret < 0)
                {
                    break;
                }

                ret = dsh_lib.DshAddTPRJ_LIST(ref prj_list, ref prj_info);
                dsh_lib.DshFreeTPRJ_INFO(ref prj_info);
                if (ret < 0)
                {
                    break;
                }
            }

            if (ret < 0)
            {
                dsh_lib.DshFreeTPRJ_LIST(ref prj_list);
                return -1;
            }

            /* TPRJ_ERR_INFO 구조체 메모리 할당 */
            TPRJ_ERR_INFO err_info = new TPRJ_ERR_INFO();

            /* Project 생성(목록) ACK 전송 */
            ret = prilavel_api.GemSendS16F15(eqid, ref prj_list, ref err_info, (prilavel_api.CallbackS16F15Ptr)null, IntPtr.Zero);
            // A negative send result is returned with rsp_info left only cleared.
            dsh_lib.DshFreeTPRJ_LIST(ref prj_list);
            if (ret < 0)
            {
                return ret;
            }


            // Parses the reply the same way callback_S16F15 does, frees its native memory and
            // returns the send result.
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
