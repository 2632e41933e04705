/*
 * Asks equipment eqid for a recipe's details through S15F17, keyed by rcpid and rcpseccode, and
 * turns the native TRCP_S15F18_INFO reply into a RecipeSectionResponse. Overloads that take rcpid
 * and rcpseccode store them in the fields before sending, so a later send without them reuses the
 * last values. The callback path keeps the response, user callback, user value and reply buffer
 * behind a DshLib.save_attr handle for callback_S15F17, while send_wait blocks. Both paths hand
 * the reply to setup_rsp_info. It copies the main section, the section list and the errors, and
 * then frees the native reply.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
	/*!
	 * \brief GEM 클래스 S15F17: 레시피 상세정보 요청
	 * 
	 * 레시피 상세정보(전체/선택)를 요청하고 응답 결과를 RecipeSectionResponse 클래스에 저장한다.
	 */
	public class PrilavelS15F17Send : IDisposable
	{
		/*! 검색하려는 레시피 명칭 */
		public string rcpid;
		/*! 명령을 수행할 설비 식별명 */
		public int eqid = 0;
		/*! 전체(R_ALL) 또는 선택(R_SELECT) 구분값 */
		public int rcpseccode = 0;

		~PrilavelS15F17Send()
		{
			Dispose( );

			PrilavelDebug.OutLogN( 81 , -1 );
		}

		bool disposed = false;

		/// <summary>
		/// Holds no owned objects, so disposing only sets the flag, suppresses finalization and
		/// logs under id 81.
		/// </summary>
		public void Dispose() 
		{
			if (!disposed)
			{
				GC.SuppressFinalize(this);
				disposed = true;

				PrilavelDebug.OutLogN( 81 , 0 );
			}
		}

		void new_up()
		{
			PrilavelDebug.OutLogN( 81 , 1 );
		}
		public static void reset_count()
		{
			PrilavelDebug.reset_trace_count( 81 );
		}
		public static int get_trace_count( ref int nc , ref int dc , ref int fc )
		{
			return PrilavelDebug.get_trace_count( 81 , ref nc , ref dc , ref fc );
		}

		#region 설정 관련
		/*!
		 * \brief 기본 생성자 
		 */
		public PrilavelS15F17Send()
		{
			new_up( );
		}

		/*!
		 * \brief Eqid 생성자 
		 */
		public PrilavelS15F17Send( int eqid )
		{
			this.eqid = eqid;

			new_up( );
		}

		/*!
		 * \brief 전송 정보를 설정하는 루틴 
		 */
		public void set_info( string rcpid , int rcpseccode )
		{
			this.rcpid = rcpid;
			this.rcpseccode = rcpseccode;
		}
		#endregion

		/*!
		 * \brief 레시피 상세정보(전체/선택)를 검색하여 저장한다.
		 * \param rcpid 검색하려는 레시피 명칭 
		 * \param rcpseccode 전체(R_ALL) 또는 선택(R_SELECT) 구분값.
		 */
		public int Send(string rcpid, int rcpseccode, ref RecipeSectionResponse rsp_info, PrilavelCallback.callback_s15f17 callback, uint upara)
		{
			return send_S15F17(rcpid, rcpseccode, ref rsp_info, callback, upara);
		}

		/*!
		 * \brief 레시피 상세정보(전체/선택)를 검색하여 저장한다.
		 * \param rcpid 검색하려는 레시피 명칭 
		 * \param rcpseccode 전체(R_ALL) 또는 선택(R_SELECT) 구분값.
		 */
		public int send_S15F17(string rcpid, int rcpseccode, ref RecipeSectionResponse rsp_info, PrilavelCallback.callback_s15f17 callback, uint upara)
		{
			this.rcpid = rcpid;
			this.rcpseccode = rcpseccode;
			return send_S15F17(ref rsp_info, callback, upara);
		}

		/*!
		 * \brief 레시피 상세정보(전체/선택)를 검색하여 저장한다.
		 */
		public int Send(ref RecipeSectionResponse rsp_info, PrilavelCallback.callback_s15f17 callback, uint upara)
		{
			return send_S15F17(ref rsp_info, callback, upara);
		}

		/*!
		 * \brief 레시피 상세정보(전체/선택)를 검색하여 저장한다.
		 */
		public int send_S15F17(ref RecipeSectionResponse rsp_info, PrilavelCallback.callback_s15f17 callback, uint upara)
		{
			// Clears the response first so that a failed completion reaches the callback empty.
			rsp_info.clear();
			TS15F17_attr_save save = new TS15F17_attr_save();
			save.callback = callback;
			save.upara = upara;
			save.rsp_info = rsp_info;
			int rtn;
			TRCP_S15F18_INFO info = new TRCP_S15F18_INFO();

			// Reply buffer initialised from a default TRCP_S15F18_INFO. It is freed below if rtn
			// is negative, and otherwise in callback_S15F17.
			save.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(info));
			Marshal.StructureToPtr(info, save.erptr, false);

			IntPtr save_in = DshLib.save_attr(save);

			rtn = prilavel_api.GemSendS15F17(eqid, rcpid, rcpseccode,
				save.erptr, cback_s15f17, save_in);

			if (rtn < 0)
			{
				Marshal.FreeCoTaskMem(save.erptr);
				DshLib.free_attr(save_in);
			}
			return rtn;
		}

		public struct TS15F17_attr_save
		{
			public RecipeSectionResponse rsp_info;
			public uint upara;
			public IntPtr erptr;
			public PrilavelCallback.callback_s15f17 callback;
		}

		/// <summary>
		/// The static field keeps the delegate given to native code reachable by the garbage
		/// collector.
		/// </summary>
		static prilavel_api.GemS15F17PtrCallback cback_s15f17 = new prilavel_api.GemS15F17PtrCallback(callback_S15F17);
		private static int callback_S15F17(int eqid, int end_status, ref TRCP_S15F18_INFO einfo, IntPtr save_ptr)
		{
			TS15F17_attr_save save;
			save = (TS15F17_attr_save)DshLib.load_attr(save_ptr);

			if (end_status >= 0)
			{
				// setup_rsp_info both copies the reply and frees its native contents.
				setup_rsp_info(ref save.rsp_info, ref einfo);
			}

			// Invoked for every completion, including a negative end_status.
			save.callback(eqid, end_status, ref save.rsp_info, save.upara);

			Marshal.FreeCoTaskMem(save.erptr);
			DshLib.free_attr(save_ptr);

			return 0;
		}

		/*!
		 * \brief 레시피 상세정보(전체/선택)를 검색하여 저장한다.
		 * \param rcpid 검색하려는 레시피 명칭 
		 * \param rcpseccode 전체(R_ALL) 또는 선택(R_SELECT) 구분값.
		 */
		public int send_wait(string rcpid, int rcpseccode, ref RecipeSectionResponse rsp_info)
		{
			this.rcpid = rcpid;
			this.rcpseccode = rcpseccode;
			return send_wait(ref rsp_info);
		}

		/*!
		 * \brief 레시피 상세정보(전체/선택)를 검색하여 저장한다.
		 */
		public int send_wait(ref RecipeSectionResponse rsp_info)
		{
			rsp_info.clear();

			TRCP_S15F18_INFO info = new TRCP_S15F18_INFO();
			// Blocking form: a null callback and a zero handle, with the reply written into the
			// local info.
			int err = prilavel_api.GemSendS15F17(eqid, rcpid, rcpseccode,
				ref info, null, IntPtr.Zero);

			// Only a zero return fills the response; on any other return it stays as clear left
			// it.
			if (err == 0)
			{
				setup_rsp_info(ref rsp_info, ref info);
			}
			return err;
		}

		/// <summary>
		/// Shared by both send paths. It ends by freeing the native reply, so the pointers in info
		/// must not be read after it returns.
		/// </summary>
		public static void setup_rsp_info(ref RecipeSectionResponse rsp_info, ref TRCP_S15F18_INFO info)
		{
			// rcpbody is read from the native pointer twice: once for the field, and once for
			// set_init_info together with q_count and rmack.
			rsp_info.rcpbody = Marshal.PtrToStringAnsi(info.rcpbody);
			rsp_info.set_init_info(info.q_count, Marshal.PtrToStringAnsi(info.rcpbody), info.rmack);

			string name;
			IntPtr[] list_prt;

			// main section 처리
			if (info.r_count > 0)
			{
				// The main section is read only when r_count is positive. m_secnm points at a
				// single RecipeSectionName, while secnm_list below is an array of pointers.
				RecipeSectionName main = (RecipeSectionName)Marshal.PtrToStructure(info.m_secnm, typeof(RecipeSectionName));
				name = Marshal.PtrToStringAnsi(main.rcpsecnm);

				rsp_info.set_m_secnm(name);

				if (main.attr_count > 0)
				{
					list_prt = new IntPtr[main.attr_count];
					// attr_list holds attr_count pointers. They are copied into a managed IntPtr
					// array, and each entry is then marshaled to a TRCP_PARA.
					Marshal.Copy(main.attr_list, list_prt, 0, main.attr_count);

					for (int j = 0; j < main.attr_count; j++)
					{
						TRCP_PARA attr = (TRCP_PARA)Marshal.PtrToStructure(list_prt[j], typeof(TRCP_PARA));
						name = Marshal.PtrToStringAnsi(attr.rcpparnm);

						rsp_info.add_m_secnm_attr(name, attr.par_fmt, attr.par_size, attr.rcpparval);
					}
				}
			}

			// section list 처리
			if (info.s_count > 0)
			{
				// Example: s_count 2 with attr_count 3 in each section gives two add_secnm calls
				// and six add_secnm_attr calls, with indices 0,0,0,1,1,1.
				list_prt = new IntPtr[info.s_count];
				Marshal.Copy(info.secnm_list, list_prt, 0, info.s_count);

				for (int i = 0; i < info.s_count; i++)
				{
					RecipeSectionName section = (RecipeSectionName)Marshal.PtrToStructure(list_prt[i], typeof(RecipeSectionName));

					name = Marshal.PtrToStringAnsi(section.rcpsecnm);
					rsp_info.add_secnm(name);

					if (section.attr_count > 0)
					{
						IntPtr[] list_attr2 = new IntPtr[section.attr_count];
						Marshal.Copy(section.attr_list, list_attr2, 0 , section.attr_count);

						for (int j = 0; j < section.attr_count; j++)
						{
							TRCP_PARA attr = (TRCP_PARA)Marshal.PtrToStructure(list_attr2[j], typeof(TRCP_PARA));

							name = Marshal.PtrToStringAnsi(attr.rcpparnm);
							// Attributes are tagged with the loop index i, which matches the order
							// of the add_secnm calls.
							rsp_info.add_secnm_attr(i, name, attr.par_fmt, attr.par_size, attr.rcpparval);
						}
					}
				}
			}

			if (info.err_count > 0)
			{
				list_prt = new IntPtr[info.err_count];
				// err_list likewise holds err_count pointers to TERR_INFO entries; each entry is
				// passed to add_err as its code and text.
				Marshal.Copy(info.err_list, list_prt, 0, info.err_count);

				for (int i = 0; i < info.err_count; i++)
				{
					TERR_INFO err = (TERR_INFO)Marshal.PtrToStructure(list_prt[i], typeof(TERR_INFO));

					rsp_info.add_err(err.errcode, err.errtext);
				}
			}

			// Freed last, after every string and struct has been copied out of the native reply.
			dsh_lib.DshFreeTRCP_S15F18_INFO(ref info);
		}
	}
}
