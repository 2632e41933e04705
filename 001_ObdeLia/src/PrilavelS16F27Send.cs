/*
 * Sends a control job command to a GEM instance and reports its acknowledgement in a DshS16F27Rsp.
 * The command comes from a private copy of a PrilavelCjCmd, made in a constructor or in
 * set_cmd_info, and may carry one parameter. send builds the native command and hands an unmanaged
 * error buffer and the saved context to the native sender. callback_S16F27 then fills the
 * response, calls the user callback and frees them. send_wait does the same in one blocking call,
 * and Dispose frees the copied command's parameter.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
	public class PrilavelS16F27Send : IDisposable
	{
		private static prilavel_api.CallbackS16F27Ptr cback_s16f27 = new prilavel_api.CallbackS16F27Ptr(callback_S16F27);
		public struct TS16F27_attr_save
		{
			public DshS16F27Rsp rsp_info;
			public UInt32 upara;
			public IntPtr erptr;
			public PrilavelCallback.callback_s16f27 callback;
		}

		/// <summary>
		/// Private copy of the command. It stays null after the constructors that take no
		/// cjcmd_info, and both send paths then return -1.
		/// </summary>
		public PrilavelCjCmd cjcmd;

		/* GEM 인스턴스번호 */
		public int eqid = 0;
		private bool disposed = false;		//소멸여부

		public PrilavelS16F27Send()
		{
			new_up();
		}

		public PrilavelS16F27Send(PrilavelCjCmd cjcmd_info)
		{
			new_up();
			cjcmd = new PrilavelCjCmd();
			// With a null cjcmd_info, cjcmd is an empty PrilavelCjCmd rather than null.
			if (cjcmd_info != null) cjcmd_info.copy(ref cjcmd);
		}

		public PrilavelS16F27Send(int eqid)
		{
			this.eqid = eqid;
			new_up();
		}

		public PrilavelS16F27Send(int eqid, PrilavelCjCmd cjcmd_info)
		{
			this.eqid = eqid;
			cjcmd = new PrilavelCjCmd();
			if (cjcmd_info != null) cjcmd_info.copy(ref cjcmd);
			new_up();
		}

		~PrilavelS16F27Send()
		{
			Dispose();
			PrilavelDebug.OutLogN(99, -1);
		}

		public void Dispose()		// implements IDisposable.Dispose
		{
			if (!disposed)
			{
				// Releases the command parameter through clear before finalization is suppressed.
				clear();

				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(99, 0);
			}
		}

		private void new_up()
		{
			PrilavelDebug.OutLogN(99, 1);
		}

		public static void reset_count()
		{
			PrilavelDebug.reset_trace_count(99);
		}

		public static int get_trace_count(ref int nc, ref int dc, ref int fc)
		{
			return PrilavelDebug.get_trace_count(99, ref nc, ref dc, ref fc);
		}

        /* CJCMD 정보 지우기 */
		public void clear()
		{
			// Frees only the parameter object; cjcmd itself stays set.
			if (cjcmd != null)
			{
				if (cjcmd.obj_para != null)
				{
					cjcmd.obj_para.free();
				}
			}
		}

		public void set_cmd_info(PrilavelCjCmd cjcmd_info)
        {
			// Replaces any earlier command with a fresh copy. cjcmd_info must not be null, since
			// copy is called on it.
			cjcmd = new PrilavelCjCmd();
			cjcmd_info.copy(ref cjcmd);
		}

		/* Project PR동작 */
		public int send(ref DshS16F27Rsp rsp_info, PrilavelCallback.callback_s16f27 callback, UInt32 upara)
		{
			return send_S16F27(ref rsp_info, callback, upara);
		}

        /* Project PR동작 */
		public int send_S16F27(ref DshS16F27Rsp rsp_info, PrilavelCallback.callback_s16f27 callback, UInt32 upara)
		{
            // A missing command or response object fails with -1 before any native memory is
            // allocated.
            if (cjcmd == null) return -1;
            if (rsp_info == null) return -1;

            int ret = 0;
            TCJ_CMD_INFO cmd_info = new TCJ_CMD_INFO();
            // Starts the native command from the job ID and command. The parameter is added only
            // when para_flag is set; otherwise ret stays 0.
            dsh_lib.DshInitTCJ_CMD_INFO(ref cmd_info, this.cjcmd.cjid, this.cjcmd.cmd);
            if (cjcmd.para_flag)
            {
                ret = dsh_lib.DshAddTCJ_CMD_INFO(ref cmd_info, cjcmd.obj_para.name, cjcmd.obj_para.format, cjcmd.obj_para.size,
                    cjcmd.obj_para.value);
            }
            // A failed add frees the native command and returns -1.
            if (ret < 0)
            {
                dsh_lib.DshFreeTCJ_CMD_INFO(ref cmd_info);
            }
            if (ret < 0) return -1;

            TS16F27_attr_save attr_save = new TS16F27_attr_save();
            attr_save.callback = callback;
            attr_save.upara = upara;
            attr_save.rsp_info = rsp_info;

            /* TCJ_CMD_ERR_INFO 구조체 메모리 할당 */
            TCJ_CMD_ERR_INFO err_info = new TCJ_CMD_ERR_INFO();
            // Unmanaged error buffer that lives until callback_S16F27 frees it, or is freed below
            // if the send fails.
            attr_save.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(err_info));
            Marshal.StructureToPtr(err_info, attr_save.erptr, false);

            /* TS16F27_attr_save 구조체 메모리 할당 */
            IntPtr attr_ptr = DshLib.save_attr(attr_save);

            ret = prilavel_api.GemSendS16F27(eqid, ref cmd_info, attr_save.erptr, cback_s16f27, attr_ptr);
            // The native command is freed as soon as the send returns; only the context buffers
            // wait for the callback.
            dsh_lib.DshFreeTCJ_CMD_INFO(ref cmd_info);
            if (ret < 0)
            {
                Marshal.FreeCoTaskMem(attr_save.erptr);
                DshLib.free_attr(attr_ptr);
            }
            return ret;
        }

        /* Project PR 명령 ACK 응답에 대한 콜백 함수 */
        private static int callback_S16F27(int eqid, int end_status, ref TCJ_CMD_ERR_INFO einfo, IntPtr save_ptr)
		{
            // Restores the context that send_S16F27 saved.
            TS16F27_attr_save attr_save = (TS16F27_attr_save)DshLib.load_attr(save_ptr);

            // For a non-negative status, err_flag is set only when the reply carries an error
            // pointer, and that error's code and text go to set_obj_err. On a negative status the
            // user callback gets rsp_info unchanged.
            if (end_status >= 0)
            {
                attr_save.rsp_info.acka = einfo.acka;
                attr_save.rsp_info.err_flag = false;
                if (einfo.err_info != IntPtr.Zero)
                {
                    attr_save.rsp_info.err_flag = true;
                    TERR_INFO err_info = (TERR_INFO)Marshal.PtrToStructure(einfo.err_info, typeof(TERR_INFO));
                    attr_save.rsp_info.set_obj_err(err_info.errcode, err_info.errtext);
                }

                /* TCJ_CMD_ERR_INFO 구조체 해제하기 */
                dsh_lib.DshFreeTCJ_CMD_ERR_INFO(ref einfo);
            }

            // The user callback runs before the buffers are freed; save_ptr is not valid
            // afterwards.
            attr_save.callback(eqid, end_status, ref attr_save.rsp_info, attr_save.upara);

            Marshal.FreeCoTaskMem(attr_save.erptr);
            DshLib.free_attr(save_ptr);
            return 0;
        }

        /// <summary>
        /// Blocking form of send_S16F27 with the same preconditions; err_info is filled in place,
        /// and nothing outlives the call.
        /// </summary>
        public int send_wait(ref DshS16F27Rsp rsp_info)
		{
			if (cjcmd == null) return -1;
			if (rsp_info == null) return -1;

            int ret = 0;
            TCJ_CMD_INFO cmd_info = new TCJ_CMD_INFO();
            dsh_lib.DshInitTCJ_CMD_INFO(ref cmd_info, this.cjcmd.cjid, this.cjcmd.cmd);
            if (cjcmd.para_flag)
            {
                ret = dsh_lib.DshAddTCJ_CMD_INFO(ref cmd_info, cjcmd.obj_para.name, cjcmd.obj_para.format, cjcmd.obj_para.size,
                    cjcmd.obj_para.value);
            }
            if (ret < 0)
            {
                dsh_lib.DshFreeTCJ_CMD_INFO(ref cmd_info);
            }
            if (ret < 0) return -1;

            /* TCJ_CMD_ERR_INFO 구조체 메모리 할당 */
            TCJ_CMD_ERR_INFO err_info = new TCJ_CMD_ERR_INFO();

            ret = prilavel_api.GemSendS16F27(eqid, ref cmd_info, ref err_info, (prilavel_api.CallbackS16F27Ptr)null, IntPtr.Zero);
            dsh_lib.DshFreeTCJ_CMD_INFO(ref cmd_info);
            // Only a result of exactly 0 is parsed and freed; any other result is returned with
            // rsp_info untouched.
            if (ret == 0)
            {
                rsp_info.acka = err_info.acka;
                rsp_info.err_flag = false;
                if (err_info.err_info != IntPtr.Zero)
                {
                    rsp_info.err_flag = true;
                    TERR_INFO terr_info = (TERR_INFO)Marshal.PtrToStructure(err_info.err_info, typeof(TERR_INFO));
                    rsp_info.set_obj_err(terr_info.errcode, terr_info.errtext);
                }

                /* TCJ_CMD_ERR_INFO 구조체 해제하기 */
                dsh_lib.DshFreeTCJ_CMD_ERR_INFO(ref err_info);
            }
            return ret;
        }
	}
}
