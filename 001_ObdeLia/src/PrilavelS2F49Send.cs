using System; 
using System.Runtime.InteropServices; 

namespace ObdeLia
{
	/// <summary>
	///  給 S2F49 的資料格式 (送出服務請求)
	/// </summary>

	public class PrilavelS2F49Send : IDisposable
	{
		/// <summary>
		/// Layout copied to unmanaged memory for an asynchronous send and read back in the
		/// callback. The callback delegate and rsp_info are held only through this copy while the
		/// send is pending.
		/// </summary>
		public struct TS2F49_attr_save { 
		public uint upara;
		public PrilavelCallback.callback_s2f49 callback; 
		public PrilavelRCmdRsp rsp_info;
		public IntPtr erptr;
		}

		/// <summary>
		/// callback function
		/// </summary>
		private static prilavel_api.S2F49CallbackPtr cback_s2f49 = new prilavel_api.S2F49CallbackPtr(callback_S2F49);

		/// <summary>
		/// Holds a private copy of the caller's command, so later changes to the caller's object do
		/// not affect what is sent.
		/// </summary>
		public PrilavelERCmd cmd_info;
		public int eqid = 0;
		private bool disposed = false;

		/// <summary>
		/// Constructor, without information
		/// </summary>

		public PrilavelS2F49Send() {
			cmd_info = new PrilavelERCmd();
			new_up();
		}
		/// <summary>
		/// Constructor, with information
		/// </summary>
		/// <param name="info" type="PrilavelERCmd">The information for sending service request</param> 

		public PrilavelS2F49Send(ref PrilavelERCmd info) 
		{
			cmd_info = new PrilavelERCmd();
			info.copy(ref cmd_info);
			new_up();
		}

		public PrilavelS2F49Send(int eqid) {
			this.eqid = eqid;
			cmd_info = new PrilavelERCmd();
			new_up();
		}

		public PrilavelS2F49Send(int eqid, ref PrilavelERCmd info) 
		{
			this.eqid = eqid;
			cmd_info = new PrilavelERCmd();
			info.copy(ref cmd_info);
			new_up();
		}

		/// <summary>
		/// The finalizer logs a -1 after Dispose, so the trace counters under 128 can tell
		/// finalized instances apart from explicitly disposed ones.
		/// </summary>
		~PrilavelS2F49Send() {
      Dispose();
      PrilavelDebug.OutLogN(128, -1);
    }
    /// <summary>
		///  to release resource
		/// </summary>

    public void Dispose() {
      if(!disposed) {
        if(cmd_info != null) {
          cmd_info.Dispose();
          cmd_info = null;
        }
        // Suppressing finalization here means an explicitly disposed object is never counted again
        // by the finalizer.
        GC.SuppressFinalize(this);
        disposed = true;
        PrilavelDebug.OutLogN(128, 0);
      }
     }
		/// <summary>
		/// To add new count
		/// </summary>

		private void new_up() {
			PrilavelDebug.OutLogN(128, 1);
		}
		public static void reset_count() {
			PrilavelDebug.reset_trace_count(128);
		}

		public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
			return PrilavelDebug.get_trace_count(128, ref nc, ref dc, ref fc);
		}

		//--------------------------------------------------------

		/// <summary>
		/// set the information for sending service request
		/// </summary>
		/// <param name="info" type="PrilavelERCmd">The information for sending service request</param> 
		/// <returns>void</returns>

		public void set_info(ref PrilavelERCmd info) {
			// set_info after Dispose recreates cmd_info, so the object can still send after being
			// disposed.
			if(cmd_info == null) cmd_info = new PrilavelERCmd();
			info.copy(ref cmd_info);
		}

		/// <summary>
		/// Send out the S2F49 service request message
		/// </summary>
		/// <param name="rsp_info" type="PrilavelRCmdRsp">The response of message</param> 
		/// <param name="callback" type="PrilavelCallback.callback_s2f49">The callback function for the service request</param> 
		/// <param name="upara" type="uint">The user defined argument to callback function</param> 
		/// <returns>int > 0 for ok else for error</returns>

		public int send(ref PrilavelRCmdRsp rsp_info, PrilavelCallback.callback_s2f49 callback, uint upara) {
			return send_s2f49(ref rsp_info, callback, upara);
		}

		/// <summary>
		/// Send out the S2F49 service request message, the response is given to the callback function
		/// </summary>
		/// <param name="rsp_info" type="PrilavelRCmdRsp">The response of message</param> 
		/// <param name="callback" type="PrilavelCallback.callback_s2f49">The callback function for the service request</param> 
		/// <param name="upara" type="uint">The user defined argument to callback function</param> 
		/// <returns>int > 0 for ok else for error</returns> 

		public int send_s2f49(ref PrilavelRCmdRsp rsp_info, PrilavelCallback.callback_s2f49 callback, uint upara) 
		{
			if(cmd_info == null) return -1;
			if(rsp_info == null) return -1;

			// Cleared first, so a failure returned before any reply leaves the caller with an
			// empty response instead of stale acknowledgements.
			rsp_info.clear();

			int ret = 0;

			TS2F49_attr_save atts_send;
			atts_send = new TS2F49_attr_save();
			atts_send.callback = callback;
			atts_send.rsp_info = rsp_info;
			atts_send.upara = upara;

			TERCMD_HERR_INFO rinfo = new TERCMD_HERR_INFO();
			// Unmanaged error-info buffer that the driver fills in asynchronously. It must outlive
			// this call and is freed in callback_S2F49, or below if the send fails.
			atts_send.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(rinfo));
			Marshal.StructureToPtr(rinfo, atts_send.erptr, false);

			// The save block is passed to the driver as the user pointer and comes back as
			// save_ptr in the callback. Ownership moves to the callback once the send succeeds.
			IntPtr atts_ptr = DshLib.save_attr(atts_send);

			TERCMD_INFO stinfo = new TERCMD_INFO();
		  ret = setup_cmd_info(ref stinfo, ref cmd_info);
			if(ret >= 0) {
				ret = prilavel_api.GemSendS2F49(eqid, ref stinfo, atts_send.erptr, cback_s2f49, atts_ptr);
		  }
		
			// On failure no callback will come, so both blocks are freed here. On success they
			// must not be freed, or the callback would read freed memory.
			if(ret < 0) {
				Marshal.FreeCoTaskMem(atts_send.erptr);
				DshLib.free_attr(atts_ptr);
			}

			// The request structure is freed on every path, since the driver only needs it during
			// the send call.
			dsh_lib.DshFreeTERCMD_INFO(ref stinfo);
			return ret;
    }

		/// <summary>
		/// Callback function for sending out S2F49 service request message
		/// </summary>
		/// <param name="eqid" type="int"> The identifier of device driver</param> 
		/// <param name="end_status" type="int"> Return value</param> 
		/// <param name="rsp" type="TERCMD_HERR_INFO"> the response from remote machine</param> 
		/// <param name="save_ptr" type="IntPtr"> Pointer to the structure TS2F49_attr_save</param> 
		/// <returns>void</returns> 

		private static int callback_S2F49(int eqid,
							int end_status,
							ref TERCMD_HERR_INFO rsp,
							IntPtr save_ptr) 
		{
			// Rebuilds the managed struct from the unmanaged copy; rsp_info is the same object the
			// caller passed to send_s2f49.
			TS2F49_attr_save atts_save = (TS2F49_attr_save)DshLib.load_attr(save_ptr);
			atts_save.rsp_info.clear();

			// 因為先做 callback , 免得 free atts_save 太早
			if (end_status == 0) {
				// Acknowledgements are parsed only when end_status is 0; any other status reaches
				// the callback with an empty response.
				setup_rsp_info(ref atts_save.rsp_info, ref rsp);
			}

			// The user callback runs before the blocks are freed, so save_ptr and erptr stay valid
			// while the user code runs.
			atts_save.callback(eqid, end_status, ref atts_save.rsp_info, atts_save.upara);

			Marshal.FreeCoTaskMem(atts_save.erptr);
			DshLib.free_attr(save_ptr);
			return 0;
		}

		/// <summary>
		/// To send out a S2F49 message and wait for the response
		/// </summary>
		/// <param name="rsp_info" type="PrilavelRCmdRsp">The response message of S2F49 message</param> 
		/// <returns>int > 0 for ok else for error</returns> 

		public int send_wait(ref PrilavelRCmdRsp rsp_info) 
		{
			if(cmd_info == null) return -1;
			if(rsp_info == null) return -1;

			rsp_info.clear();

			int ret = 0;

			TERCMD_HERR_INFO rinfo = new TERCMD_HERR_INFO();

			TERCMD_INFO stinfo = new TERCMD_INFO();

		  ret = setup_cmd_info(ref stinfo, ref cmd_info);
			if(ret >= 0) {
				// With a null callback and a zero user pointer the driver fills rinfo before
				// returning, so no unmanaged save block is needed.
				ret = prilavel_api.GemSendS2F49(eqid, ref stinfo, ref rinfo, (prilavel_api.S2F49CallbackPtr)null, IntPtr.Zero);
				dsh_lib.DshFreeTERCMD_INFO(ref stinfo);
				// Only a return of exactly 0 fills rsp_info; positive returns come back with an
				// empty response.
				if (ret == 0) { 
					setup_rsp_info(ref rsp_info, ref rinfo);
				}
		  }

			return ret;
		}

		/// <summary>
		/// To setup TERCMD_INFO structure
		/// </summary>
		/// <param name="rinfo" type="TERCMD_INFO">The TERCMD_INFO variable</param> 
		/// <param name="cmd_info" type="PrilavelERCmd">The service request command</param> 
		/// <returns>int > 0 for ok else for error</returns> 

		private int setup_cmd_info(ref TERCMD_INFO rinfo, ref PrilavelERCmd cmd_info) 
		{
			int ret = 0;
			dsh_lib.DshInitTERCMD_INFO(ref rinfo, 
																cmd_info.objspec,
                                 cmd_info.cmd,
                                 cmd_info.count);
			// A parameter with exactly one entry is added by its own name. If its format is 0, its
			// values from sub_list[i] are added by index as a list. Parameters with several
			// entries are added as a named group (cp_name, format 0, size = entry count), then
			// each entry is added by position k.
			for(int i = 0; i < cmd_info.count; i++) {
				if(cmd_info.list[i].count == 1) {
					ret = dsh_lib.DshAddTERCMD_INFO_PARA(ref rinfo,
                                         cmd_info.list[i].para_list[0].name,
                                         cmd_info.list[i].para_list[0].format,
                                         cmd_info.list[i].para_list[0].size,
                                         cmd_info.list[i].para_list[0].value);
					// Stops at the first negative driver result and returns it, so no partial
					// request is sent.
					if(ret < 0) break;
					if(cmd_info.list[i].para_list[0].format == 0) {
						int j = cmd_info.sub_list[i].count;
						for(int k = 0; k < j; k++) {
							 ret = dsh_lib.DshAddTERCMD_PARA_VAL(ref rinfo,
                                         i,
                                         k,
                                         cmd_info.sub_list[i].data_list[k].format,
                                         cmd_info.sub_list[i].data_list[k].size,
                                         cmd_info.sub_list[i].data_list[k].value);
							// This break leaves only the inner loop; the check after the if/else
							// ends the outer loop.
							if(ret < 0) break;
						}
						
					}
				}
				else {
					int j = cmd_info.list[i].count;

					ret = dsh_lib.DshAddTERCMD_INFO_PARA(ref rinfo,
                                       cmd_info.list[i].cp_name,
                                       0,
                                       j, 
                                       IntPtr.Zero);
					if(ret < 0) break;
					for(int k = 0; k < j; k++) {
						ret = dsh_lib.DshAddTERCMD_PARA_EXT(ref rinfo,
                                       cmd_info.list[i].para_list[k].name,
                                       k,
                                       cmd_info.list[i].para_list[k].format,
                                       cmd_info.list[i].para_list[k].size,
                                       cmd_info.list[i].para_list[k].value);
						if(ret < 0) break;
					}
				}
				if(ret < 0) break;
			}
			return ret;
		}

		/// <summary>
		/// To setup PrilavelRCmdRsp object
		/// </summary>
		/// <param name="rsp_info" type="PrilavelRCmdRsp">The PrilavelRCmdRsp object</param> 
		/// <param name="einfo" type="TERCMD_HERR_INFO">The TERCMD_HERR_INFO variable</param> 
		/// <returns>void</returns> 

		private static void setup_rsp_info(ref PrilavelRCmdRsp rsp_info, ref TERCMD_HERR_INFO einfo) 
		{
			// hcack is set before clear(), because clear() only resets the acknowledge list and
			// keeps the code.
			rsp_info.hcack = einfo.hcack;
		  rsp_info.clear();
			// cpname_list and cepack_list are parallel native arrays of err_count entries: one
			// name pointer and one int code per entry.
			if(einfo.err_count > 0) {
		    IntPtr[] ip_list = new IntPtr[einfo.err_count];
		    Marshal.Copy(einfo.cpname_list, ip_list, 0, einfo.err_count);
		    int[] code_list = new int[einfo.err_count];
		    Marshal.Copy(einfo.cepack_list, code_list, 0, einfo.err_count);
			  for(int i = 0; i < einfo.err_count; i++) {
					string text = Marshal.PtrToStringAnsi(ip_list[i]);
					rsp_info.add_ack(text, code_list[i]);
			  }
			}

			// Frees the native reply after copying, so every caller must pass a reply that came
			// from the driver.
			dsh_lib.DshFreeTERCMD_HERR_INFO(ref einfo);
		}
	}
}
