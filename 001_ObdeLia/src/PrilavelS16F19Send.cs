/*
 * Asks a GEM instance for the state of its projects and collects each project pointer and state
 * into a DshPrjStateList. send makes the request asynchronously. It keeps the callback, user value
 * and an unmanaged TPRJ_STATE_LIST buffer behind a saved pointer, which callback_S16F19 restores
 * and frees. send_wait passes a local TPRJ_STATE_LIST and parses it in place. Neither path sends
 * any input beyond the instance number.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
	public class PrilavelS16F19Send : IDisposable
	{
		/// <summary>
		/// Static so the delegate given to native code stays reachable while replies are pending.
		/// </summary>
		private static prilavel_api.CallbackS16F19Ptr cback_s16f19 = new prilavel_api.CallbackS16F19Ptr(callback_S16F19);
		/// <summary>
		/// Here erptr points to an unmanaged TPRJ_STATE_LIST buffer, not an error structure.
		/// </summary>
		public struct TS16F19_attr_save
		{
			public DshPrjStateList rsp_info;
			public UInt32 upara;
			public IntPtr erptr;
			public PrilavelCallback.callback_s16f19 callback;
		}

		/* GEM 인스턴스번호 */
		public int eqid = 0;
		private bool disposed = false;		//소멸여부

		public PrilavelS16F19Send()
		{
			new_up();
		}

		public PrilavelS16F19Send(int eqid)
		{
			this.eqid = eqid;
			new_up();
		}

		~PrilavelS16F19Send()
		{
			Dispose();
			PrilavelDebug.OutLogN(96, -1);
		}

		public void Dispose()		// implements IDisposable.Dispose
		{
			if (!disposed)
			{
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(96, 0);
			}
		}

		private void new_up()
		{
			PrilavelDebug.OutLogN(96, 1);
		}

		public static void reset_count()
		{
			PrilavelDebug.reset_trace_count(96);
		}

		public static int get_trace_count(ref int nc, ref int dc, ref int fc)
		{
			return PrilavelDebug.get_trace_count(96, ref nc, ref dc, ref fc);
		}

        /* Project 상태 전송하기 */
		public int send(ref DshPrjStateList rsp_info, PrilavelCallback.callback_s16f19 callback, UInt32 upara)
		{
			return send_S16F19(ref rsp_info, callback, upara);
		}

		/* Project 상태 파악하기 */
		public int send_S16F19(ref DshPrjStateList rsp_info, PrilavelCallback.callback_s16f19 callback, UInt32 upara)
		{
            // Old entries are cleared so the reply starts from an empty list.
            rsp_info.clear();

            TS16F19_attr_save attr_save = new TS16F19_attr_save();
            attr_save.callback = callback;
            attr_save.upara = upara;
            attr_save.rsp_info = rsp_info;

            /* TPRJ_STATE_LIST 구조체 메모리 할당 */
            TPRJ_STATE_LIST state_info = new TPRJ_STATE_LIST();
            // The buffer lives until callback_S16F19 frees it, or is freed below if the send
            // fails.
            attr_save.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(state_info));
            Marshal.StructureToPtr(state_info, attr_save.erptr, false);

            /* TS16F19_attr_save 구조체 메모리 할당 */
            IntPtr attr_ptr = DshLib.save_attr(attr_save);

            int ret = prilavel_api.GemSendS16F19(eqid, attr_save.erptr, cback_s16f19, attr_ptr);
            if (ret < 0)
            {
                Marshal.FreeCoTaskMem(attr_save.erptr);
                DshLib.free_attr(attr_ptr);
            }
            return ret;
        }

        /* Project 상태 파악 응답에 대한 콜백 함수 */
        private static int callback_S16F19(int eqid, int end_status, ref TPRJ_STATE_LIST einfo, IntPtr save_ptr)
		{
            // Restores the context that send_S16F19 saved.
            TS16F19_attr_save attr_save = (TS16F19_attr_save)DshLib.load_attr(save_ptr);

            // Only an end status of exactly 0 is parsed; any other value, positive ones included,
            // passes the cleared list to the user callback.
            if (end_status == 0)
            {
                int prj_count = einfo.prj_count;
                if (prj_count > 0)
                {
                    // prj_list and state_list are parallel arrays of prj_count entries, pointers
                    // and ints, paired by index. With prj_count 2, (pPtr[0], iPtr[0]) and then
                    // (pPtr[1], iPtr[1]) are added. The pointer is passed on as is, not converted
                    // to a string here.
                    IntPtr[] pPtr = new IntPtr[prj_count];
                    Marshal.Copy(einfo.prj_list, pPtr, 0, prj_count);
                    int[] iPtr = new int[prj_count];
                    Marshal.Copy(einfo.state_list, iPtr, 0, prj_count);

                    for (int i = 0; i < prj_count; i++)
                    {
                        attr_save.rsp_info.add_prj_state(pPtr[i], iPtr[i]);
                    }
                }

                /* TPRJ_STATE_LIST 구조체 해제하기 */
                dsh_lib.DshFreeTPRJ_STATE_LIST(ref einfo);
            }

            // The user callback runs before the context buffers are freed, and save_ptr is invalid
            // after this.
            attr_save.callback(eqid, end_status, ref attr_save.rsp_info, attr_save.upara);

            Marshal.FreeCoTaskMem(attr_save.erptr);
            DshLib.free_attr(save_ptr);
            return 0;
        }

        /* Project 상태 파악하기(대기) */
        public int send_wait(ref DshPrjStateList rsp_info)
		{
            rsp_info.clear();

            /* TPRJ_STATE_LIST 구조체 메모리 할당 */
            TPRJ_STATE_LIST state_info = new TPRJ_STATE_LIST();

            // Blocking form: the native call fills state_info directly. As in the callback, the
            // reply is parsed and freed only when the result is exactly 0.
            int ret = prilavel_api.GemSendS16F19(eqid, ref state_info, (prilavel_api.CallbackS16F19Ptr)null, IntPtr.Zero);
            if (ret == 0)
            {
                int prj_count = state_info.prj_count;
                if (prj_count > 0)
                {
                    IntPtr[] pPtr = new IntPtr[prj_count];
                    Marshal.Copy(state_info.prj_list, pPtr, 0, prj_count);
                    int[] iPtr = new int[prj_count];
                    Marshal.Copy(state_info.state_list, iPtr, 0, prj_count);

                    for (int i = 0; i < prj_count; i++)
                    {
                        rsp_info.add_prj_state(pPtr[i], iPtr[i]);
                    }
                }

                /* TPRJ_STATE_LIST 구조체 해제하기 */
                dsh_lib.DshFreeTPRJ_STATE_LIST(ref state_info);
            }

            return ret;
        }
	}
}
