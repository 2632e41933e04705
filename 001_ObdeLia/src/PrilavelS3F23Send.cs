using System; 
using System.Runtime.InteropServices; 

namespace ObdeLia
{
	/// <summary>
	///  給 S3F23 的資料格式 (送出動作服務請求)
	/// </summary>

	public class PrilavelS3F23Send : IDisposable
	{
		/// <summary>
		/// Layout copied to unmanaged memory for an asynchronous S3F23 send and read back in
		/// callback_S3F23. The callback and response are held only through this copy while the send
		/// is pending.
		/// </summary>
		public struct TS3F23_attr_save { 
		public uint upara;
		public PrilavelCallback.callback_s3f23 callback; 
		public PrilavelPortActionRsp rsp_info;
		public IntPtr erptr;
		}

		/// <summary>
		/// callback function
		/// </summary>
		private static prilavel_api.S3F23CallbackPtr cback_s3f23 = new prilavel_api.S3F23CallbackPtr(callback_S3F23);

		public DshPortGroupAction action_info;
		public int eqid = 0;
		private bool disposed = false;

		/// <summary>
		/// Constructor, without information
		/// </summary>

		public PrilavelS3F23Send() {
			action_info = new DshPortGroupAction();
			new_up();
		}
		/// <summary>
		/// Constructor, with information
		/// </summary>
		/// <param name="info" type="PrilavelPortGroupAction">The information for sending action service request</param> 

		public PrilavelS3F23Send(ref DshPortGroupAction info) 
		{
			action_info = new DshPortGroupAction();
			info.copy(ref action_info);
			new_up();
		}

		public PrilavelS3F23Send(int eqid) {
			this.eqid = eqid;
			action_info = new DshPortGroupAction();
			new_up();
		}

		public PrilavelS3F23Send(int eqid, ref DshPortGroupAction info) 
		{
			this.eqid = eqid;
			action_info = new DshPortGroupAction();
			info.copy(ref action_info);
			new_up();
		}

		~PrilavelS3F23Send() {
      Dispose();
      PrilavelDebug.OutLogN(132, -1);
    }
    /// <summary>
		///  to release resource
		/// </summary>

    public void Dispose() {
      if(!disposed) {
        if(action_info != null) {
          action_info.Dispose();
          action_info = null;
        }
        GC.SuppressFinalize(this);
        disposed = true;
        PrilavelDebug.OutLogN(132, 0);
      }
     }
		/// <summary>
		/// To add new count
		/// </summary>

		private void new_up() {
			PrilavelDebug.OutLogN(132, 1);
		}
		public static void reset_count() {
			PrilavelDebug.reset_trace_count(132);
		}

		public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
			return PrilavelDebug.get_trace_count(132, ref nc, ref dc, ref fc);
		}

		//--------------------------------------------------------

		/// <summary>
		/// set the information for sending service request
		/// </summary>
		/// <param name="info" type="PrilavelPortGroupAction">The information for sending action service request</param> 
		/// <returns>void</returns>

		public void set_info(ref DshPortGroupAction info) {
			if(action_info == null) action_info = new DshPortGroupAction();
			info.copy(ref action_info);
		}

		/// <summary>
		/// Send out the S3F23 service request message
		/// </summary>
		/// <param name="rsp_info" type="PrilavelPortActionRsp">The response of message</param> 
		/// <param name="callback" type="PrilavelCallback.callback_s3f23">The callback function for the service request</param> 
		/// <param name="upara" type="uint">The user defined argument to callback function</param> 
		/// <returns>int > 0 for ok else for error</returns>

		public int send(ref PrilavelPortActionRsp rsp_info, PrilavelCallback.callback_s3f23 callback, uint upara) {
			return send_s3f23(ref rsp_info, callback, upara);
		}

		public int send_s3f23(ref PrilavelPortActionRsp rsp_info, PrilavelCallback.callback_s3f23 callback, uint upara) 
		{
			if(action_info == null) return -1;
			if(rsp_info == null) return -1;

			rsp_info.clear();

			int ret = 0;

			TS3F23_attr_save atts_send;
			atts_send = new TS3F23_attr_save();
			atts_send.callback = callback;
			atts_send.rsp_info = rsp_info;
			atts_send.upara = upara;

			TCACT_ERR_INFO rinfo = new TCACT_ERR_INFO();
			// Unmanaged error buffer that the driver fills later. It is freed in the callback, or
			// below if the send fails.
			atts_send.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(rinfo));
			Marshal.StructureToPtr(rinfo, atts_send.erptr, false);

			// Passed as the driver's user pointer and returned as save_ptr. After a successful
			// send, the callback owns it.
			IntPtr atts_ptr = DshLib.save_attr(atts_send);

			TPORTG_INFO stinfo = new TPORTG_INFO();
		  ret = setup_action_info(ref stinfo);
			if(ret >= 0) {
				ret = prilavel_api.GemSendS3F23(eqid, ref stinfo, atts_send.erptr, cback_s3f23, atts_ptr);
		  }
		
			// No callback follows a failed send, so both blocks are released here. After success,
			// freeing them here would leave the callback reading freed memory.
			if(ret < 0) {
				Marshal.FreeCoTaskMem(atts_send.erptr);
				DshLib.free_attr(atts_ptr);
			}

			dsh_lib.DshFreeTPORTG_INFO(ref stinfo);
			return ret;
    }

		/// <summary>
		/// Callback function for sending out S3F23 service request message
		/// </summary>
		/// <param name="eqid" type="int"> The identifier of device driver</param> 
		/// <param name="end_status" type="int"> Return value</param> 
		/// <param name="rsp" type="TCACT_ERR_INFO"> the response from remote machine</param> 
		/// <param name="save_ptr" type="IntPtr"> Pointer to the structure TS3F23_attr_save</param> 
		/// <returns>void</returns> 

		private static int callback_S3F23(int eqid,
							int end_status,
							ref TCACT_ERR_INFO rsp,
							IntPtr save_ptr) 
		{
			TS3F23_attr_save atts_save = (TS3F23_attr_save)DshLib.load_attr(save_ptr);
			// Unlike S2F49 and S3F27, the reply is parsed for every end_status, and the response
			// is not cleared first.
			atts_save.rsp_info.caack = rsp.caack;
		  int cnt = rsp.err_count;
      if(cnt > 0) {
		    IntPtr[] ip_list = new IntPtr[cnt];
		    Marshal.Copy(rsp.err_list, ip_list, 0, cnt);
			  for(int i = 0; i < cnt; i++) {
					// err_list is a native array of pointers, each to a TERR_INFO with a code and
					// an ANSI text pointer.
					TERR_INFO rinfo = (TERR_INFO)Marshal.PtrToStructure(ip_list[i], typeof(TERR_INFO));
					atts_save.rsp_info.add_error(rinfo.errcode, Marshal.PtrToStringAnsi(rinfo.errtext));
			  }
      }

			// 因為先做 callback , 免得 free atts_save 太早
			atts_save.callback(eqid, end_status, ref atts_save.rsp_info, atts_save.upara);

			dsh_lib.DshFreeTCACT_ERR_INFO(ref rsp);
			Marshal.FreeCoTaskMem(atts_save.erptr);
			DshLib.free_attr(save_ptr);
			return 0;
		}

		/// <summary>
		/// To send out a S3F23 message and wait for the response
		/// </summary>
		/// <param name="rsp_info" type="PrilavelPortActionRsp">The response message of S3F23 message</param> 
		/// <returns>int > 0 for ok else for error</returns> 

		public int send_wait(ref PrilavelPortActionRsp rsp_info) 
		{
			if(action_info == null) return -1;
			if(rsp_info == null) return -1;

			rsp_info.clear();

			int ret = 0;

			TCACT_ERR_INFO rinfo = new TCACT_ERR_INFO();

			TPORTG_INFO stinfo = new TPORTG_INFO();

		  ret = setup_action_info(ref stinfo);
			if(ret >= 0) {
				ret = prilavel_api.GemSendS3F23(eqid, ref stinfo, ref rinfo, (prilavel_api.S3F23CallbackPtr)null, IntPtr.Zero);
				dsh_lib.DshFreeTPORTG_INFO(ref stinfo);
				if (ret == 0) { 
					setup_err_info(ref rsp_info, ref rinfo);
				}
		  }

			return ret;
		}


		/// <summary>
		/// To setup TPORTG_INFO structure
		/// </summary>
		/// <param name="rinfo" type="TPORTG_INFO">The TPORTG_INFO variable</param> 
		/// <returns>int > 0 for ok else for error</returns> 

		private int setup_action_info(ref TPORTG_INFO rinfo) {
			int ret = 0;
			dsh_lib.DshInitTPORTG_INFO(ref rinfo, 
																action_info.action, 
                                 action_info.group_name, 
                                 action_info.count); 
			for(int i = 0; i < action_info.count; i++) {	
				// Results are OR-ed together, so any negative result sets the sign bit and gives a
				// negative total, but that total does not keep any single error code.
				ret |= dsh_lib.DshAddTPORTG_INFO(ref rinfo, 
                                       action_info.list[i].name,
                                       action_info.list[i].format,
                                       action_info.list[i].size,
                                       action_info.list[i].value);
		  }
			return ret;
		}

		/// <summary>
		/// To setup PrilavelPortActionRsp object
		/// </summary>
		/// <param name="rsp_info" type="PrilavelPortActionRsp">The information for S3F23 response</param> 
		/// <param name="einfo" type="TCACT_ERR_INFO">The information for S3F23 response</param> 
		/// <returns>void</returns> 

		private static void setup_err_info(ref PrilavelPortActionRsp rsp_info, ref TCACT_ERR_INFO einfo) {
			// The native error list is released after copying, so einfo must not be used after
			// this call.
			rsp_info.caack = einfo.caack;
		  int cnt = einfo.err_count;
      if(cnt > 0) {
			  IntPtr[] ip_list = new IntPtr[cnt];
			  Marshal.Copy(einfo.err_list, ip_list, 0, cnt);
			  for(int i = 0; i < cnt; i++) {
					TERR_INFO rinfo = (TERR_INFO)Marshal.PtrToStructure(ip_list[i], typeof(TERR_INFO));
					rsp_info.add_error(rinfo.errcode, Marshal.PtrToStringAnsi(rinfo.errtext));
			  }
  		}
		  dsh_lib.DshFreeTCACT_ERR_INFO(ref einfo);
		}
	}
}
