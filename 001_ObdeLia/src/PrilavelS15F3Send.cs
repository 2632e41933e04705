/*
 * Sends a recipe command, RemoteCommand, for rcpid to equipment eqid as S15F3 and returns rmack
 * and an error list in a RecipeResponse. Overloads that take rcpid and a command store them in the
 * fields first, so later sends without arguments reuse the last pair. Send posts with a native
 * reply buffer and a DshLib.save_attr handle, which callback_S15F3 unpacks, fills and frees.
 * send_wait blocks and fills the response directly. Debug counters under id 83 track construction,
 * Dispose and finalization.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
	/*!
	 * \brief GEM 클래스 S15F3: 레시피 명령
	 * 
	 * 레시피에 대한 명령을 S15F3으로 송신하고 응답 결과를 RecipeResponse 클래스에 저장한다.
	 */
	public class PrilavelS15F3Send : IDisposable
	{
		/*! 명령 대상 레시피 명칭 */
		public string rcpid;
		/*! 레시피에 대한 명령 */
		public int RemoteCommand;
		/*! 명령을 수행할 설비 식별명 */
		public int eqid = 0;

		~PrilavelS15F3Send()
		{
			Dispose( );

			PrilavelDebug.OutLogN( 83 , -1 );
		}

		bool disposed = false;

		/// <summary>
		/// Owns nothing, so the first call only sets the flag, suppresses finalization and logs;
		/// later calls do nothing.
		/// </summary>
		public void Dispose() 
		{
			if (!disposed)
			{
				GC.SuppressFinalize(this);
				disposed = true;

				PrilavelDebug.OutLogN( 83 , 0 );
			}
		}

		void new_up()
		{
			PrilavelDebug.OutLogN( 83 , 1 );
		}
		public static void reset_count()
		{
			PrilavelDebug.reset_trace_count( 83 );
		}
		public static int get_trace_count( ref int nc , ref int dc , ref int fc )
		{
			return PrilavelDebug.get_trace_count( 83 , ref nc , ref dc , ref fc );
		}

		#region 설정 관련
		/*!
		 * \brief 기본 생성자 
		 */
		public PrilavelS15F3Send()
		{
			new_up( );
		}

		/*!
		 * \brief Eqid 생성자 
		 */
		public PrilavelS15F3Send( int eqid )
		{
			this.eqid = eqid;

			new_up( );
		}

		/*!
		 * \brief 전송 정보를 설정하는 루틴 
		 */
		public void set_info( string rcpid , int rmnscmd )
		{
			this.rcpid = rcpid;
			this.RemoteCommand = rmnscmd;
		}
		#endregion

		/*!
		 * \brief 파라메타 설정 후 송신하는 루틴 
		 */
		public int Send( string rcpid , int rmnscmd , ref RecipeResponse rspinfo , PrilavelCallback.callback_s15f3 callback , uint upara )
		{
			return send_S15F3( rcpid , rmnscmd , ref rspinfo , callback , upara );
		}

		/*!
		 * \brief 파라메타 설정 후 송신하는 루틴 
		 */
		public int send_S15F3( string rcpid , int rmnscmd , ref RecipeResponse rspinfo , PrilavelCallback.callback_s15f3 callback , uint upara )
		{
			this.rcpid = rcpid;
			this.RemoteCommand = rmnscmd;
			return send_S15F3( ref rspinfo , callback , upara );
		}

		/*!
		 * \brief 저장한 INFO에 대해 송신하는 루틴 
		 */
		public int Send( ref RecipeResponse rspinfo , PrilavelCallback.callback_s15f3 callback , uint upara )
		{
			return send_S15F3( ref rspinfo , callback , upara );
		}

		/*!
		 * \brief 저장한 INFO에 대해 송신하는 루틴 
		 */
		public int send_S15F3( ref RecipeResponse rspinfo , PrilavelCallback.callback_s15f3 callback , uint upara )
		{
			// The response is emptied before sending.
			rspinfo.clear();
			TS15F3_attr_save save = new TS15F3_attr_save();
			save.callback = callback;
			save.upara = upara;
			save.rspinfo = rspinfo;

			TRCP_ERR_INFO info_err = new TRCP_ERR_INFO();

			// Reply buffer from a default TRCP_ERR_INFO. If rtn is negative, this buffer and the
			// handle are freed here; otherwise callback_S15F3 frees them.
			save.erptr = Marshal.AllocCoTaskMem( Marshal.SizeOf( info_err ) );
			Marshal.StructureToPtr( info_err , save.erptr , false );

			IntPtr save_in = DshLib.save_attr(save);

			int rtn = prilavel_api.GemSendS15F3( eqid , rcpid , RemoteCommand , save.erptr , cback_s15f3 , save_in );

			// rtn이 -1인경우 할당된 메모리를 해제해준다.
			if ( rtn < 0 )
			{
				Marshal.FreeCoTaskMem( save.erptr );
				DshLib.free_attr( save_in );
			}
			return rtn;
		}

		public struct TS15F3_attr_save
		{
			public RecipeResponse rspinfo;
			public uint upara;
			public IntPtr erptr;
			public PrilavelCallback.callback_s15f3 callback;
		}

		/// <summary>
		/// Held in a static field so the delegate stays reachable while native code can call it.
		/// </summary>
		static prilavel_api.GemS15F3PtrCallback cback_s15f3 = new prilavel_api.GemS15F3PtrCallback( callback_S15F3 );
		static int callback_S15F3( 
			int eqid , 
			int end_status , 
			ref TRCP_ERR_INFO einfo , 
			IntPtr save_ptr )
		{
			TS15F3_attr_save save;
			save = (TS15F3_attr_save)DshLib.load_attr(save_ptr);

			if ( end_status >= 0 )
			{
				// Copies rmack, sizes list with set_count and fills it from the native error list.
				save.rspinfo.rmack = einfo.rmack;
				save.rspinfo.set_count( einfo.err_count );

				PrilavelObjError.copy_err_list( einfo.err_list , ref save.rspinfo.list , einfo.err_count );
			}

			// The user callback runs for every completion; for a negative end_status the response
			// is left as cleared.
			save.callback( eqid , end_status , ref save.rspinfo , save.upara );

			// Native error data is released only when end_status is exactly 0, after the user
			// callback has run.
			if ( end_status == 0 ) dsh_lib.DshFreeTRCP_ERR_INFO( ref einfo );

			Marshal.FreeCoTaskMem( save.erptr );
			DshLib.free_attr( save_ptr );
			return 0;
		}

		/*!
		 * \brief 파라메타 설정 후 송신하는 루틴 
		 */
		public int send_wait( string rcpid , int rmnscmd , ref RecipeResponse rspinfo )
		{
			this.rcpid = rcpid;
			this.RemoteCommand = rmnscmd;
			return send_wait( ref rspinfo );
		}

		/*!
		 * \brief 저장한 INFO에 대해 송신하는 루틴 
		 */
		public int send_wait( ref RecipeResponse rspinfo )
		{
			rspinfo.clear();

			TRCP_ERR_INFO info_err = new TRCP_ERR_INFO();

			// Blocking form: no callback and a zero handle, with the reply written into the local
			// info_err.
			int rtn = prilavel_api.GemSendS15F3( eqid , rcpid , RemoteCommand , 
				ref info_err , null , IntPtr.Zero );

			// Any non-negative return is taken as success, and the errors are copied before the
			// native reply is freed.
			if ( rtn >= 0 )
			{
				rspinfo.rmack = info_err.rmack;
				rspinfo.set_count( info_err.err_count );
				PrilavelObjError.copy_err_list( info_err.err_list , ref rspinfo.list , info_err.err_count );
				dsh_lib.DshFreeTRCP_ERR_INFO( ref info_err );
			}
			return rtn;
		}
	}
}
