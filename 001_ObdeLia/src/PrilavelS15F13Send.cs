/*
 * Registers a recipe with equipment eqid by sending S15F13 through prilavel_api; update_flag is
 * passed unchanged to the library. Before each send, prepare_set turns the stored DshRecipe
 * rcp_class into the native TRCP_INFO in pinfo. The callback path saves the RecipeResponse, user
 * callback, user value and a native reply buffer behind a DshLib.save_attr handle, and
 * callback_S15F13 unpacks, fills and frees it. send_wait blocks and fills the response directly.
 * Debug counters under id 79 track construction, Dispose and finalization.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
	/*!
	 * \brief GEM 클래스 S15F13: 레시피 등록 
	 * 
	 * GEM 클래스의 S15F13 명령을 구현한 클래스로 PrilavelS15F13Send 클래스는 PrilavelRecipe 클래스 정보를 이용
	 * 하여 전송문으로 만들어 송신하고 응답 처리 루틴을 통하여 RecipeResponse 클래스에 응답 결과를 저장한다.
	 */
	public class PrilavelS15F13Send : IDisposable
	{
		/*! 레시피 정보에 대한 값 */
        public DshRecipe rcp_class;
		/*! 명령을 수행할 설비 식별명 */
        public int eqid = 0;
		/*! 레시피 등록 구분 플래그 */
        public int update_flag = 0;

        /// <summary>
        /// Reused native recipe buffer; prepare_set fills it, and DshFreeTRCP_INFO releases its
        /// contents after each GemSendS15F13.
        /// </summary>
        TRCP_INFO pinfo = new TRCP_INFO();

        ~PrilavelS15F13Send()
        {
            Dispose( );

            PrilavelDebug.OutLogN( 79 , -1 );
        }

        bool disposed = false;

        /// <summary>
        /// Disposes and drops rcp_class only on the first call; the disposed flag turns repeated
        /// calls into no-ops.
        /// </summary>
        public void Dispose() 
        {
            if (!disposed)
            {
                if ( rcp_class != null ) 
                {
                    rcp_class.Dispose();  
                    rcp_class = null;
                }
                GC.SuppressFinalize(this);
                disposed = true;

                PrilavelDebug.OutLogN( 79 , 0 );
            }
        }

        void new_up()
        {
            PrilavelDebug.OutLogN( 79 , 1 );
        }
        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count( 79 );
        }
        public static int get_trace_count( ref int nc , ref int dc , ref int fc )
        {
            return PrilavelDebug.get_trace_count( 79 , ref nc , ref dc , ref fc );
        }

        #region 설정 관련
		/*!
		 * \brief 기본 생성자 
		 */
        public PrilavelS15F13Send()
        {
            new_up( );
        }
        
		/*!  
		 * \brief 파라메터 생성자 
		 * \param update_flag I_TMP(등록) S_ACT(활성화) C_CRT || I_TMP_ S_ _ C_CRT  
		 */
        public PrilavelS15F13Send( int update_flag , ref DshRecipe rclass )
        {
            this.update_flag = update_flag;
            rcp_class = new DshRecipe();
            // The caller's recipe is copied into a new DshRecipe held by this object; rclass must
            // not be null because copy is called on it.
            rclass.copy( ref rcp_class );

            new_up( );
        }

		/*!
		 * \brief Eqid 생성자 
		 */
        public PrilavelS15F13Send( int eqid )
        {
            this.eqid = eqid;

            new_up( );
        }

		/*!
		 * \brief 각 항목별 생성자 
		 */
        public PrilavelS15F13Send( int eqid , int update_flag , ref DshRecipe rclass )
        {
            this.eqid = eqid;
            this.update_flag = update_flag;

            rcp_class = new DshRecipe(); 
            rclass.copy( ref rcp_class );

            new_up( );
        }

		/*!
		 * \brief 전송 정보를 설정하는 루틴 
		 */
        public void set_update_flag( int flag )
        {
            update_flag = flag;
        }

		/*!
		 * \brief 전송 정보를 설정하는 루틴 
		 */
        public void set_recipe( ref DshRecipe rclass )
        {
            // rcp_class is allocated on first use so that copy has a target.
            if ( rcp_class == null ) 
                rcp_class = new DshRecipe(); 
            rclass.copy( ref rcp_class );
        }
        #endregion


		/*!
		 * \brief 저장한 INFO에 대해 송신하는 루틴 
		 */
        public int Send( ref RecipeResponse rsp_info , PrilavelCallback.callback_s15f13 callback, uint upara )
        {
            return send_s15f13( ref rsp_info , callback , upara );
        }

		/*!
		 * \brief 저장한 INFO에 대해 송신하는 루틴 
		 */
        public int send_s15f13( ref RecipeResponse rsp_info , PrilavelCallback.callback_s15f13 callback, uint upara )
        {
            // Returns -1 when no recipe has been stored yet.
            if(rcp_class == null) return  -1;

            int err;
            // A negative prepare_set result is returned unchanged instead of being mapped to -1.
            err = rcp_class.prepare_set(ref pinfo);
            if ( err < 0 ) return err;

            return send_S15F13( ref pinfo , ref rsp_info , callback , upara );
        }

        private int send_S15F13( 
            ref TRCP_INFO pinfo , 
            ref RecipeResponse rsp_info , 
            PrilavelCallback.callback_s15f13 callback, 
            uint upara )
        {
			// A null response returns -1 before anything is allocated.
			if(rsp_info == null) return -1;

			rsp_info.clear();
            TS15F13_para_save save = new TS15F13_para_save();
			save.callback = callback;
			save.upara = upara;
			save.rsp_info = rsp_info;

			TRCP_ERR_INFO info_err = new TRCP_ERR_INFO();

			// Reply buffer initialised from a default TRCP_ERR_INFO. It is freed below on failure,
			// or in callback_S15F13 after completion.
			save.erptr = Marshal.AllocCoTaskMem( Marshal.SizeOf( info_err ) );
			Marshal.StructureToPtr( info_err , save.erptr , false );
    
			IntPtr save_in = DshLib.save_attr(save);

			int rtn = prilavel_api.GemSendS15F13(eqid, ref pinfo, update_flag , save.erptr , 
				cback_s15f13 , save_in );

			// The native recipe contents are freed right after sending, whether or not the send
			// succeeded.
			dsh_lib.DshFreeTRCP_INFO(ref pinfo);

			// rtn이 -1인경우 할당된 메모리를 해제해준다.
			if ( rtn < 0 ) 
			{
				Marshal.FreeCoTaskMem( save.erptr );
				DshLib.free_attr( save_in );
			}

			return rtn;
		}

        public struct TS15F13_para_save
        {
            public RecipeResponse rsp_info;
            public uint upara;
            public IntPtr erptr;
            public PrilavelCallback.callback_s15f13 callback;    
		}
            
		/// <summary>
		/// Held in a static field so the delegate passed to native code stays reachable while
		/// callbacks may still arrive.
		/// </summary>
		static prilavel_api.GemS15F13PtrCallback cback_s15f13 = new prilavel_api.GemS15F13PtrCallback( callback_S15F13 );
		static int callback_S15F13( 
			int eqid , 
			int end_status , 
			ref TRCP_ERR_INFO einfo , 
			IntPtr save_ptr )
		{
			TS15F13_para_save save;
			save = (TS15F13_para_save)DshLib.load_attr(save_ptr);

			if ( end_status >= 0 )
			{
                // On success, rmack is copied, set_count sizes list for err_count and
                // copy_err_list fills it. The native error data is freed in this block, before the
                // user callback runs.
                save.rsp_info.rmack = einfo.rmack;
                save.rsp_info.set_count( einfo.err_count );

				PrilavelObjError.copy_err_list( einfo.err_list , ref save.rsp_info.list , einfo.err_count );

				dsh_lib.DshFreeTRCP_ERR_INFO(ref einfo);
			}

			// Called for every completion, including a negative end_status; in that case the
			// response keeps only what clear left in it.
			save.callback(eqid, end_status, ref save.rsp_info, save.upara);

			Marshal.FreeCoTaskMem( save.erptr );
			DshLib.free_attr( save_ptr );
            return 0;
		}

		/*!
		 * \brief 저장한 INFO에 대해 송신하는 루틴 
		 */
		public int send_wait( ref RecipeResponse rsp_info )
		{
			// The response is cleared first, so it is empty even when the method returns -1 for a
			// missing recipe.
			rsp_info.clear();

			TRCP_ERR_INFO info_err = new TRCP_ERR_INFO();

			if ( rcp_class == null ) return -1;

			int rtn = rcp_class.prepare_set(ref pinfo);
			if ( rtn < 0 ) return rtn;

			// Blocking form: a null callback and a zero handle, with the reply written into the
			// local info_err.
			rtn = prilavel_api.GemSendS15F13(eqid, ref pinfo, update_flag , 
				ref info_err , null , IntPtr.Zero );

			dsh_lib.DshFreeTRCP_INFO(ref pinfo);

			// Any non-negative return counts as success here, while S14F9's send_wait requires
			// exactly 0.
			if ( rtn >= 0 )
			{
				rsp_info.rmack = info_err.rmack;
                rsp_info.set_count( info_err.err_count );
				PrilavelObjError.copy_err_list( info_err.err_list , ref rsp_info.list , info_err.err_count );
				dsh_lib.DshFreeTRCP_ERR_INFO(ref info_err);
			}

			return rtn;
		}
	}
}
