/*
 * Sends an S14F11 request for a control job, either asynchronously with a caller callback or
 * synchronously with send_wait. The request is built in the shared pinfo field, either from the
 * API by cjid or from a ControlJob's prepare_set, and is freed after each send. For async sends,
 * the response object, callback, user value and an error buffer are packed into TS14F11_para_save
 * and stored with DshLib.save_attr. The static callback loads them back, fills the response and
 * releases them.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ConstrainedExecution;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;


namespace ObdeLia
{
	///	<summary> S14F11CJ application class. </SUMMARY>
	public class PrilavelS14F11Send : IDisposable
	{
		public int eqid = 0;
		public ControlJob cj_class;

		/// <summary>
		/// Travels through the native call as an opaque handle, so that the static callback can
		/// reach the caller's response object and callback.
		/// </summary>
		public struct	TS14F11_para_save
		{
			public	ControlJobResponse		rsp_info;
			public	UInt32			upara;
			public	IntPtr			erptr;
			public	PrilavelCallback.callback_s14f11	callback;
		};

		/// <summary>
		/// Kept in a static field so the delegate stays reachable for the life of the type while
		/// native code may call it.
		/// </summary>
		static prilavel_api.CallbackS14F11Ptr			cback_s14f11 = new prilavel_api.CallbackS14F11Ptr(callback_S14F11);

		/// <summary>
		/// Shared by every send method; each send overwrites it and frees it after the native call.
		/// </summary>
		private	TOBJ_INFO	pinfo = new TOBJ_INFO();
		private bool		disposed = false;
		public PrilavelS14F11Send() { new_up(); }
		public PrilavelS14F11Send(ControlJob cj_classx) { cj_class = new ControlJob(); cj_classx.copy(ref cj_class); new_up(); }
		public PrilavelS14F11Send(int eqid) { this.eqid = eqid; new_up(); }
		public PrilavelS14F11Send(int eqid, ref ControlJob cj_classx) { this.eqid = eqid; cj_class = new ControlJob(); cj_classx.copy(ref cj_class); new_up(); }
		~PrilavelS14F11Send() { Dispose(); PrilavelDebug.OutLogN(0x4B,-1); }
		public void Dispose() {
			if(!disposed) {
				if(cj_class != null) { cj_class.Dispose(); cj_class = null; }
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(0x4B,0);
			}
		}
		private void new_up() { PrilavelDebug.OutLogN(0x4B,1); }
		static public void reset_count() { PrilavelDebug.reset_trace_count(0x4B); }
		static public int get_trace_count(ref int nc,ref int dc,ref int fc) { return PrilavelDebug.get_trace_count(0x4B,ref nc,ref dc,ref fc); }

		/// <summary>
		/// Copies info into this object's job, creating the job first if none is held.
		/// </summary>
		public void set_info(ref ControlJob info) { if(cj_class == null) cj_class = new ControlJob(); info.copy(ref cj_class); }

		public int send_s14f11(string cjid, ref ControlJobResponse rsp_info, PrilavelCallback.callback_s14f11 callback, UInt32 upara) { if(prilavel_api.GemGetCjInfo(eqid,cjid,ref pinfo) < 0) return -1; return send_S14F11(ref pinfo,ref rsp_info,callback,upara); }
		public int send(string cjid, ref ControlJobResponse rsp_info, PrilavelCallback.callback_s14f11 callback, UInt32 upara) { if(prilavel_api.GemGetCjInfo(eqid,cjid,ref pinfo) < 0) return -1; return send_S14F11(ref pinfo,ref rsp_info,callback,upara); }
		/// <summary>
		/// Copies the passed job into this object's job, but builds the request from the passed
		/// job.
		/// </summary>
		public int send_s14f11(ref ControlJob cj_class, ref ControlJobResponse rsp_info, PrilavelCallback.callback_s14f11 callback, UInt32 upara) { if(cj_class == null) cj_class = new ControlJob(); cj_class.copy(ref this.cj_class); if(cj_class.prepare_set(ref pinfo) < 0) return -1; return send_S14F11(ref pinfo,ref rsp_info,callback,upara); }
		public int send(ref ControlJob cj_class, ref ControlJobResponse rsp_info, PrilavelCallback.callback_s14f11 callback, UInt32 upara) { if(cj_class == null) cj_class = new ControlJob(); cj_class.copy(ref this.cj_class); if(cj_class.prepare_set(ref pinfo) < 0) return -1; return send_S14F11(ref pinfo,ref rsp_info,callback,upara); }
		/// <summary>
		/// Returns -1 when no job has been set through a constructor, set_info or an earlier send.
		/// </summary>
		public int send_s14f11(ref ControlJobResponse rsp_info, PrilavelCallback.callback_s14f11 callback, UInt32 upara) { if(cj_class == null) return -1; if(cj_class.prepare_set(ref pinfo) < 0) return -1; return send_S14F11(ref pinfo,ref rsp_info,callback,upara); }
		public int send(ref ControlJobResponse rsp_info, PrilavelCallback.callback_s14f11 callback, UInt32 upara) { if(cj_class == null) return -1; if(cj_class.prepare_set(ref pinfo) < 0) return -1; return send_S14F11(ref pinfo,ref rsp_info,callback,upara); }

		/// <summary>
		/// Returns -1 if rsp_info is null. If the native send fails, this method frees the error
		/// buffer and the saved handle itself. Otherwise callback_S14F11 must free them later.
		/// </summary>
		private int send_S14F11(ref TOBJ_INFO info, ref ControlJobResponse rsp_info, PrilavelCallback.callback_s14f11 callback, UInt32 upara)
		{
			if(rsp_info == null) return -1;
			rsp_info.clear();
			TS14F11_para_save	tsave = new TS14F11_para_save();
			tsave.callback			= callback;
			tsave.upara				= upara;
			tsave.rsp_info			= rsp_info;
			TOBJ_S14_ERR_INFO	em = new TOBJ_S14_ERR_INFO();
			tsave.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(em));
			Marshal.StructureToPtr(em,tsave.erptr,false);
			IntPtr		tmp = DshLib.save_attr(tsave);
			int rc = prilavel_api.GemSendS14F11(eqid,ref info,tsave.erptr,cback_s14f11,tmp);
			dsh_lib.DshFreeTOBJ_INFO(ref info);
			if(rc < 0) {
				Marshal.FreeCoTaskMem(tsave.erptr);
				DshLib.free_attr(tmp);
			}
			return rc;
		}
		/// <summary>
		/// Fills the response only when end_status is non-negative, but always calls the caller's
		/// callback. The native error info is freed only when end_status is exactly 0. The error
		/// buffer and the saved handle are always freed last.
		/// </summary>
		private static int callback_S14F11(int eqid, int end_status, ref TOBJ_S14_ERR_INFO einfo, IntPtr save_ptr)
		{
			TS14F11_para_save	para = (TS14F11_para_save)DshLib.load_attr(save_ptr);
			if(end_status >= 0) {
				para.rsp_info.init_set("",einfo.objack);
				para.rsp_info.cj_class.setup_attr_list(einfo.attr_list,einfo.attr_count);
				para.rsp_info.count = einfo.err_count;
				PrilavelObjError.copy_err_list(einfo.err_list,ref para.rsp_info.list,einfo.err_count);
			}
			para.callback(eqid, end_status, ref para.rsp_info, para.upara);
			if(end_status == 0) dsh_lib.DshFreeTOBJ_S14_ERR_INFO(ref einfo);
			Marshal.FreeCoTaskMem(para.erptr);
			DshLib.free_attr(save_ptr);
			return 0;
		}

		/// <summary>
		/// Replaces the held job with a new one for cjid before sending.
		/// </summary>
		public int send_wait(string cjid, ref ControlJobResponse rsp_info) { cj_class = new ControlJob(cjid); return send_wait(ref cj_class,ref rsp_info); }
		public int send_wait(ref ControlJob cj_class, ref ControlJobResponse rsp_info) { if(cj_class == null) cj_class = new ControlJob(); cj_class.copy(ref this.cj_class); return send_wait(ref rsp_info); }
		/// <summary>
		/// Blocks with no callback and passes 0 as the handle. The response is filled, and the
		/// native error info freed, only when the send returns exactly 0.
		/// </summary>
		public int send_wait(ref ControlJobResponse rsp_info)
		{
			if(cj_class == null) return -1;
			if(cj_class.prepare_set(ref pinfo) < 0) return -1;
			TOBJ_S14_ERR_INFO	info = new TOBJ_S14_ERR_INFO();
			int rc = prilavel_api.GemSendS14F11(eqid,ref pinfo,ref info,null,0);
			dsh_lib.DshFreeTOBJ_INFO(ref pinfo);
			if(rc == 0) {
				rsp_info.init_set("",info.objack);
				rsp_info.cj_class.setup_attr_list(info.attr_list,info.attr_count);
				rsp_info.count = info.err_count;
				PrilavelObjError.copy_err_list(info.err_list,ref rsp_info.list,info.err_count);
				dsh_lib.DshFreeTOBJ_S14_ERR_INFO(ref info);
			}
			return rc;
		}
	} // public class PrilavelS14F11Send
} // namespace ObdeLia
