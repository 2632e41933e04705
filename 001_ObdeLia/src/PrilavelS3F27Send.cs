using System; 
using System.Runtime.InteropServices; 

namespace ObdeLia
{
	/// <summary>
	///  給 S3F27 的資料格式 (請求進入/結束遠程模式)
	/// </summary>
	public class PrilavelS3F27Send : IDisposable
	{
		/// <summary>
		/// Layout copied to unmanaged memory for an asynchronous S3F27 send and read back in
		/// callback_S3F27.
		/// </summary>
		public struct TS3F27_attr_save { 
		public uint upara;
		public PrilavelCallback.callback_s3f27 callback; 
		public DshPortAccessRsp rsp_info;
		public IntPtr erptr;
		}

		/// <summary>
		/// callback function
		/// </summary>
		private static prilavel_api.S3F27CallbackPtr cback_s3f27 = new prilavel_api.S3F27CallbackPtr(callback_S3F27);

		public PrilavelPortAccess access_info;
		public int eqid = 0;
		private bool disposed = false;

		/// <summary>
		/// Constructor, without information
		/// </summary>
		public PrilavelS3F27Send() {
			access_info = new PrilavelPortAccess();
			new_up();
		}
		/// <summary>
		/// Constructor, with information
		/// </summary>
		/// <param name="info" type="PrilavelPortAccess">The information for sending access service request</param>
		public PrilavelS3F27Send(ref PrilavelPortAccess info) 
		{
			access_info = new PrilavelPortAccess();
			info.copy(ref access_info);
			new_up();
		}

		public PrilavelS3F27Send(int eqid) {
			this.eqid = eqid;
			access_info = new PrilavelPortAccess();
			new_up();
		}

		public PrilavelS3F27Send(int eqid, ref PrilavelPortAccess info) 
		{
			this.eqid = eqid;
			access_info = new PrilavelPortAccess();
			info.copy(ref access_info);
			new_up();
		}

		~PrilavelS3F27Send() {
      Dispose();
      PrilavelDebug.OutLogN(136, -1);
    }
    /// <summary>
		///  to release resource
		/// </summary>

    public void Dispose() {
      if(!disposed) {
        if(access_info != null) access_info.Dispose();
				access_info = null;
        GC.SuppressFinalize(this);
        disposed = true;
        PrilavelDebug.OutLogN(136, 0);
      }
     }
		/// <summary>
		/// To add new count
		/// </summary>
		private void new_up() {
			PrilavelDebug.OutLogN(136, 1);
		}
		public static void reset_count() {
			PrilavelDebug.reset_trace_count(136);
		}

		public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
			return PrilavelDebug.get_trace_count(136, ref nc, ref dc, ref fc);
		}

		//--------------------------------------------------------

		/// <summary>
		/// set the information for sending access service request
		/// </summary>
		/// <param name="info" type="PrilavelPortAccess">The information for sending access service request</param> 
		/// <returns>void</returns>
		public void set_info(ref PrilavelPortAccess info) {
			if(access_info == null) access_info = new PrilavelPortAccess();
			info.copy(ref access_info);
		}

		/// <summary>
		/// Send out the S3F27 service request message
		/// </summary>
		/// <param name="rsp_info" type="PrilavelPortAccessRsp">The response of message</param> 
		/// <param name="callback" type="PrilavelCallback.callback_s3f27">The callback function for the service request</param> 
		/// <param name="upara" type="uint">The user defined argument to callback function</param> 
		/// <returns>int > 0 for ok else for error</returns>

		public int send(ref DshPortAccessRsp rsp_info, PrilavelCallback.callback_s3f27 callback, uint upara) {
			return send_s3f27(ref rsp_info, callback, upara);
		}

		public int send_s3f27(ref DshPortAccessRsp rsp_info, PrilavelCallback.callback_s3f27 callback, uint upara) 
		{
			if(access_info == null) return -1;
			if(rsp_info == null) return -1;

			rsp_info.clear();

			int ret = 0;

			TS3F27_attr_save atts_send;
			atts_send = new TS3F27_attr_save();
			atts_send.callback = callback;
			atts_send.rsp_info = rsp_info;
			atts_send.upara = upara;

			TACCESS_ERR_INFO rinfo = new TACCESS_ERR_INFO();
			// Error buffer for the driver to fill asynchronously. It is freed in callback_S3F27,
			// or below if the send fails.
			atts_send.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(rinfo));
			Marshal.StructureToPtr(rinfo, atts_send.erptr, false);

			IntPtr atts_ptr = DshLib.save_attr(atts_send);

			TACCESS_INFO stinfo = new TACCESS_INFO();
			dsh_lib.DshInitTACCESS_INFO(ref stinfo, 
																access_info.mode,
                                 access_info.count);
			// Each port is added to the request; the OR-ed results go negative if any add failed.
			for(int i = 0; i < access_info.count; i++) {
				ret |= dsh_lib.DshAddTACCESS_INFO(ref stinfo,
                                       access_info.port_list[i]);
			}

		  if(ret >= 0) {
				ret = prilavel_api.GemSendS3F27(eqid, ref stinfo, atts_send.erptr, cback_s3f27, atts_ptr);
		  }

			// A failed send gets no callback, so both unmanaged blocks are released here.
			if(ret < 0) {
				Marshal.FreeCoTaskMem(atts_send.erptr);
				DshLib.free_attr(atts_ptr);
			}

			dsh_lib.DshFreeTACCESS_INFO(ref stinfo);
			return ret;
    }

		/// <summary>
		/// Callback function for sending out S3F27 service request message
		/// </summary>
		/// <param name="eqid" type="int">The identifier of device driver</param> 
		/// <param name="end_status" type="int"> Return value</param> 
		/// <param name="rsp" type="TACCESS_ERR_INFO">The response from remote machine</param> 
		/// <param name="save_ptr" type="IntPtr">Pointer to the structure TS3F27_attr_save</param> 
		/// <returns>void</returns> 
		private static int callback_S3F27(int eqid, 
							int end_status,
							ref TACCESS_ERR_INFO rsp,
							IntPtr save_ptr) 
		{
			TS3F27_attr_save atts_save = (TS3F27_attr_save)DshLib.load_attr(save_ptr);

			// 因為先做 callback , 免得 free atts_save 太早
			if (end_status == 0) {
				setup_err_info(ref atts_save.rsp_info, ref rsp);
			}

			// Runs before the save blocks are freed, so the user code still sees valid data.
			atts_save.callback(eqid, end_status, ref atts_save.rsp_info, atts_save.upara);
			Marshal.FreeCoTaskMem(atts_save.erptr);
			DshLib.free_attr(save_ptr);
			return 0;
		}

		/// <summary>
		/// To send out a S3F27 message and wait for the response
		/// </summary>
		/// <param name="rsp_info" type="PrilavelPortAccessRsp">The response message of S3F27 message</param> 
		/// <returns>int > 0 for ok else for error</returns> 
		public int send_wait(ref DshPortAccessRsp rsp_info) 
		{
			if(access_info == null) return -1;
			if(rsp_info == null) return -1;

			rsp_info.clear();

			int ret = 0;

			TACCESS_ERR_INFO rinfo = new TACCESS_ERR_INFO();

			TACCESS_INFO stinfo = new TACCESS_INFO();

			dsh_lib.DshInitTACCESS_INFO(ref stinfo, 
																access_info.mode,
                                 access_info.count);
			for(int i = 0; i < access_info.count; i++) {
				ret |= dsh_lib.DshAddTACCESS_INFO(ref stinfo,
                                       access_info.port_list[i]);
			}

		  if(ret >= 0) {
				ret = prilavel_api.GemSendS3F27(eqid, ref stinfo, ref rinfo, (prilavel_api.S3F27CallbackPtr)null, IntPtr.Zero);
				dsh_lib.DshFreeTACCESS_INFO(ref stinfo);
				// Only an exact 0 parses the reply and frees it.
				if (ret == 0) { 
					setup_err_info(ref rsp_info, ref rinfo);
				}
		  }

			return ret;
		}

		/// <summary>
		/// To setup PrilavelPortAccessRsp object
		/// </summary>
		/// <param name="rsp_info" type="PrilavelPortAccessRsp">The information for S3F27 response</param> 
		/// <param name="einfo" type="TACCESS_ERR_INFO">The information for S3F27 response</param> 
		/// <returns>void</returns> 
		private static void setup_err_info(ref DshPortAccessRsp rsp_info, ref TACCESS_ERR_INFO einfo) {
			rsp_info.caack = einfo.caack;
			int cnt = einfo.err_count;
			if(cnt > 0) {
				IntPtr[] ip_list = new IntPtr[cnt];
				Marshal.Copy(einfo.err_list, ip_list, 0, cnt);
				for(int i = 0; i < cnt; i++) {
					// Each entry in err_list points to a TACCESS_ERR_PORT holding a port, a code
					// and an ANSI text.
					TACCESS_ERR_PORT rinfo = (TACCESS_ERR_PORT)Marshal.PtrToStructure(ip_list[i], typeof(TACCESS_ERR_PORT));
					rsp_info.add_error(rinfo.port, rinfo.errcode, Marshal.PtrToStringAnsi(rinfo.errtext));
				}
			}
			dsh_lib.DshFreeTACCESS_ERR_INFO(ref einfo);
		}
	}
}
