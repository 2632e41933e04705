/*
 * Sends an S14F9 control-job request to equipment eqid through prilavel_api and returns the reply
 * in a ControlJobResponse, either through a callback or by blocking in send_wait. Every public
 * send path ends with a native TOBJ_INFO in pinfo: either GemGetCjInfo fills it from a job id, or
 * the stored cj_class fills it through prepare_set. The private send_S14F9 packs the response
 * object, user callback, user value and a native reply buffer into a handle from DshLib.save_attr.
 * When the library reports completion, the static callback_S14F9 unpacks that handle, fills the
 * response, calls the user callback and frees the buffer and handle. Debug counters under id 77
 * are logged at construction, Dispose and finalization.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
	#region Gem Class
	/*!
	 * \brief GEM 클래스 S14F9 보고
	 * 
	 * GEM 클래스의 S14F9 명령을 구현한 클래스이다.
	 * - 제어 작업 시작/생성을 요청하는 S14F9 명령을 호출하고 응답을 수신한다.
	 * 
	 */
	public class PrilavelS14F9Send : IDisposable
	{
		/*! 속성정보에 대한 값을 정의함 */
		public ControlJob cj_class;
		/*! 명령을 수행할 설비 식별명 */
		public int eqid = 0;

		/// <summary>
		/// Native request buffer shared by every send; prepare_set or GemGetCjInfo fills it, and
		/// DshFreeTOBJ_INFO releases its contents after each GemSendS14F9 call.
		/// </summary>
		TOBJ_INFO pinfo = new TOBJ_INFO();

		/// <summary>
		/// Runs Dispose, which logs 0 only if the object was not yet disposed, and then logs -1
		/// under id 77.
		/// </summary>
		~PrilavelS14F9Send()
		{
			Dispose( );

			PrilavelDebug.OutLogN( 77 , -1 );
		}

		bool disposed = false;

		/// <summary>
		/// The disposed flag makes this run once: it disposes and drops cj_class and suppresses
		/// finalization, and later calls do nothing.
		/// </summary>
		public void Dispose() 
		{
			if (!disposed)
			{
				if ( cj_class != null ) 
				{
					cj_class.Dispose();  
					cj_class = null;
				}
				GC.SuppressFinalize(this);
				disposed = true;

				PrilavelDebug.OutLogN( 77 , 0 );
			}
		}

		void new_up()
		{
			PrilavelDebug.OutLogN( 77 , 1 );
		}
		public static void reset_count()
		{
			PrilavelDebug.reset_trace_count( 77 );
		}
		/// <summary>
		/// Reads the trace counters kept under id 77 into the three ref arguments and returns
		/// PrilavelDebug's result.
		/// </summary>
		public static int get_trace_count( ref int nc , ref int dc , ref int fc )
		{
			return PrilavelDebug.get_trace_count( 77 , ref nc , ref dc , ref fc );
		}

		#region 설정 관련
		/*!
		 * \brief 기본 생성자 
		 */
		public PrilavelS14F9Send()
		{
			new_up( );
		}

		/*!
		 * \brief 제어작업 생성에 대한 생성자 
		 */
		public PrilavelS14F9Send( ref ControlJob cj_classx )
		{
			cj_class = new ControlJob( ); 
			cj_classx.copy( ref cj_class );

			new_up( );
		}

		/*!
		 * \brief EQid에 대한 생성자 
		 */
		public PrilavelS14F9Send( int eqid )
		{
			this.eqid = eqid;

			new_up( );
		}

		/*!
		 * \brief 생성자 - 각 항목별로 
		 */
		public PrilavelS14F9Send( int eqid , ref ControlJob cj_classx )
		{
			this.eqid = eqid;
			cj_class = new ControlJob(); 
			cj_classx.copy( ref cj_class );

			new_up( );
		}

		/*! \brief 전송 정보를 설정하는 루틴 */
		public void set_info( ref ControlJob info )
		{
			// cj_class is allocated on first use so that copy has an existing target.
			if ( cj_class == null ) cj_class = new ControlJob( ); 
			info.copy( ref cj_class );
		}
            
		#endregion

		/*! \brief CJOBID와 각 파라메터를 이용하여 S14F9를 전송하는 루틴 */
		public int send_S14F9( 
				string cjid , 
				ref ControlJobResponse rsp_info , 
				PrilavelCallback.callback_s14f9 callback , 
				uint upara )
		{
			// Looks the job up by id in the library and writes it into pinfo; a negative lookup
			// result becomes -1 and nothing is sent. Send(string,...) below does the same.
			if ( prilavel_api.GemGetCjInfo( eqid , cjid , ref pinfo ) < 0 ) return -1;

			return send_S14F9( ref pinfo , ref rsp_info , callback , upara );
		}

		/*!
		 * \brief 파라메타 설정 후 송신하는 루틴 
		 */
		public int Send( 
			string cjid , 
			ref ControlJobResponse rsp_info , 
			PrilavelCallback.callback_s14f9 callback , 
			uint upara )
		{
			if ( prilavel_api.GemGetCjInfo( eqid , cjid , ref pinfo ) < 0 ) return -1;

			return send_S14F9( ref pinfo , ref rsp_info , callback , upara );
		}

		/*!
		 * \brief 파라메타 설정 후 송신하는 루틴 
		 */
		public int send_S14F9( 
			ref ControlJob cj_class , 
			ref ControlJobResponse rsp_info , 
			PrilavelCallback.callback_s14f9 callback , 
			uint upara )
		{
			if ( cj_class == null ) cj_class = new ControlJob( ); 
			// The caller's job, or a new empty one when null, is copied into cj_class, so later
			// sends without a job argument reuse it.
			cj_class.copy( ref this.cj_class );

			if ( this.cj_class.prepare_set(ref pinfo) < 0 ) return -1;

			return send_S14F9( ref pinfo , ref rsp_info , callback , upara );
		}

		/*!
		 * \brief ControlJob 에 대한 복사 후 송신하는 루틴 
		 */
		public int Send( 
			ref ControlJob cj_class , 
			ref ControlJobResponse rsp_info , 
			PrilavelCallback.callback_s14f9 callback , 
			uint upara )
		{
			if ( cj_class == null ) cj_class = new ControlJob( ); 
			cj_class.copy( ref this.cj_class );

			if ( this.cj_class.prepare_set(ref pinfo) < 0 ) return -1;

			return send_S14F9( ref pinfo , ref rsp_info , callback , upara );
		}
            
		/*!
		 * \brief S14F9를 전송하는 루틴 
		 */
		public int send_S14F9( 
			ref ControlJobResponse rsp_info , 
			PrilavelCallback.callback_s14f9 callback , 
			uint upara )
		{
			// Needs a job stored earlier through a constructor, set_info or a send overload;
			// otherwise returns -1.
			if ( cj_class == null ) return -1;
			if ( cj_class.prepare_set(ref pinfo) < 0 ) return -1;

			return send_S14F9( ref pinfo , ref rsp_info , callback , upara );
		}

		/*!
		 * \brief 저장한 INFO에 대해 송신하는 루틴 
		 */
		public int Send( 
			ref ControlJobResponse rsp_info , 
			PrilavelCallback.callback_s14f9 callback , 
			uint upara )
		{
			if ( cj_class == null ) return -1;
			if ( cj_class.prepare_set(ref pinfo) < 0 ) return -1;

			return send_S14F9( ref pinfo , ref rsp_info , callback , upara );
		}

		private int send_S14F9( 
			ref TOBJ_INFO info , 
			ref ControlJobResponse rsp_info , 
			PrilavelCallback.callback_s14f9 callback , 
			uint upara )
		{
			// This path throws, while the other failure paths return -1.
			if(rsp_info == null) {
				throw new ArgumentNullException();
			}

			int rtn;
			IntPtr save_in = IntPtr.Zero;
			TS14F9_para_save save = new TS14F9_para_save();

			try
			{
				// The response is emptied before sending, so a failed completion hands the
				// callback no stale data.
				rsp_info.clear();

				save.callback = callback;
				save.upara = upara;
				save.rsp_info = rsp_info;

				TOBJ_S14_ERR_INFO info_err = new TOBJ_S14_ERR_INFO();

				// Native buffer the library fills with the reply. It starts from a default
				// TOBJ_S14_ERR_INFO and is freed below on failure, or in callback_S14F9 after
				// completion.
				save.erptr = Marshal.AllocCoTaskMem( Marshal.SizeOf( info_err ) );
				Marshal.StructureToPtr( info_err , save.erptr , false );
    
				// Packs the saved state into a handle that the library passes back unchanged as
				// save_ptr.
				save_in = DshLib.save_attr(save);

				rtn = prilavel_api.GemSendS14F9(eqid, ref info , save.erptr , cback_s14f9 , save_in );

				// The native contents of pinfo are released right after the call returns, whatever
				// rtn is.
				dsh_lib.DshFreeTOBJ_INFO(ref info);

			}
			finally
			{
			}

			// rtn이 -1인경우 할당된 메모리를 해제해준다.
			if ( rtn < 0 ) 
			{
				DshLib.free_attr( save_in );

				Marshal.FreeCoTaskMem( save.erptr );
			}
			return rtn;
		}

		public struct TS14F9_para_save
		{
			public ControlJobResponse rsp_info;
			public uint upara;
			public IntPtr erptr;
			public PrilavelCallback.callback_s14f9 callback;
		}
            
		/// <summary>
		/// Held in a static field so the delegate given to native code stays reachable by the
		/// garbage collector while callbacks can arrive.
		/// </summary>
		static prilavel_api.GemS14F9PtrCallback cback_s14f9 = new prilavel_api.GemS14F9PtrCallback( callback_S14F9 );
		static int callback_S14F9(
			int eqid , 
			int end_status , 
			ref TOBJ_S14_ERR_INFO einfo , 
			IntPtr save_ptr )
		{
			TS14F9_para_save save;
			// Recovers the TS14F9_para_save that the private send_S14F9 stored with save_attr.
			save = (TS14F9_para_save)DshLib.load_attr(save_ptr);

			if ( end_status >= 0 )
			{
				// init_set clears the response, emptying list, and creates cj_class if it is
				// missing, so setup_attr_list below has a target. count is then set, and
				// copy_err_list fills list with err_count entries.
				save.rsp_info.init_set( 
					Marshal.PtrToStringAnsi( einfo.objspec ) , 
					einfo.objack );

				save.rsp_info.count = einfo.err_count;

				PrilavelObjError.copy_err_list( 
					einfo.err_list , 
					ref save.rsp_info.list , 
					einfo.err_count );

				save.rsp_info.cj_class.setup_attr_list( einfo.attr_list , einfo.attr_count );
			}

			// The user callback runs even when end_status is negative; the response then holds
			// only what clear left in it.
			save.callback(eqid, end_status, ref save.rsp_info, save.upara);

			// The library's reply buffers are released only when end_status is 0, after the user
			// callback has read the copied data.
			if ( end_status == 0 ) dsh_lib.DshFreeTOBJ_S14_ERR_INFO( ref einfo );

			// Final release of the buffer and handle allocated in send_S14F9.
			Marshal.FreeCoTaskMem( save.erptr );
			DshLib.free_attr( save_ptr );
			return 0;
		}

		/*!
		 * \brief 파라메타 설정 후 송신하는 루틴 
		 */
		public int send_wait( string cjid , ref ControlJobResponse rsp_info )
		{
			// Builds a job from the id alone and stores it in cj_class. Send(string,...) instead
			// fetches the registered job through GemGetCjInfo.
			cj_class = new ControlJob( cjid );

			return send_wait( ref cj_class , ref rsp_info );
		}

		/*!
		 * \brief ControlJob 에 대한 복사 후 송신하는 루틴 
		 */
		public int send_wait(ref ControlJob cj_class , ref ControlJobResponse rsp_info )
		{
			if ( cj_class == null ) cj_class = new ControlJob( ); 
			cj_class.copy( ref this.cj_class );

			return send_wait( ref rsp_info );
		}

		/*!
		 * \brief 저장한 INFO에 대해 송신하는 루틴 
		 */
		public int send_wait( ref ControlJobResponse rsp_info )
		{
			if ( cj_class == null ) return -1;
			if ( cj_class.prepare_set(ref pinfo) < 0 ) return -1;

			TOBJ_S14_ERR_INFO info_err = new TOBJ_S14_ERR_INFO();

			// Blocking form: there is no callback and a zero handle, and the reply is written
			// straight into the local info_err.
			int rtn = prilavel_api.GemSendS14F9(eqid, ref pinfo , ref info_err , null , 0 );

			dsh_lib.DshFreeTOBJ_INFO(ref pinfo);

			// Only a zero return fills the response. objspec is cleared instead of being read, and
			// the attributes and error list are copied before the native reply is freed.
			if ( rtn == 0 )
			{
				rsp_info.init_set( "" , info_err.objack );
				rsp_info.cj_class.setup_attr_list( info_err.attr_list , info_err.attr_count );
				rsp_info.count = info_err.err_count;

				PrilavelObjError.copy_err_list( info_err.err_list , ref rsp_info.list , info_err.err_count );
				dsh_lib.DshFreeTOBJ_S14_ERR_INFO(ref info_err);
			}
			return rtn;
		}
	}
	#endregion
}
