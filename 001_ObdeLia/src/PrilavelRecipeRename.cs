/*
 * Holds a recipe rename request as the current id and the new id for an equipment. The request
 * comes either from set_name or from decoding an S15F5 message. do_rename passes the pair to
 * GemRenameRcpId. Construction and disposal log trace code 0x3F.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ConstrainedExecution;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;


namespace ObdeLia
{
	///	<summary> Recipe Rename Class. </SUMMARY>
	public class PrilavelRecipeRename : IDisposable
	{
		public int		eqid = 0;
		public string	rcpid;
		public string	new_rcpid;

		private bool			disposed = false;

		public PrilavelRecipeRename() { new_up(); }
		public PrilavelRecipeRename(string rcpid, string new_rcpid) { set_name(rcpid,new_rcpid); new_up(); }
		public PrilavelRecipeRename(int eqid) { this.eqid = eqid; new_up(); }
		public PrilavelRecipeRename(int eqid, string rcpid, string new_rcpid) { this.eqid = eqid; set_name(rcpid,new_rcpid); new_up(); }
		~PrilavelRecipeRename() { Dispose(); PrilavelDebug.OutLogN(0x3F,-1); }
		public void	Dispose() {
			if(!disposed) {
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(0x3F,0);
			}
		}
		private void new_up() { PrilavelDebug.OutLogN(0x3F,1); }
		static public void reset_count() { PrilavelDebug.reset_trace_count(0x3F); }
		static public int get_trace_count(ref int nc,ref int dc,ref int fc) { return PrilavelDebug.get_trace_count(0x3F,ref nc,ref dc,ref fc); }

		/// <summary>
		/// Sets both ids together so they always describe one rename.
		/// </summary>
		public void set_name(string rcpid, string new_rcpid) { this.rcpid = rcpid; this.new_rcpid = new_rcpid; }

		/// <summary>
		/// Passes the API's return code through unchanged; no checks are made here on null or empty
		/// ids.
		/// </summary>
		public int do_rename() {
			return prilavel_api.GemRenameRcpId(eqid,rcpid,new_rcpid);
		}
		/// <summary>
		/// Returns -1 and leaves both ids unchanged if decoding fails. Otherwise it frees the
		/// native info after both strings are copied.
		/// </summary>
		public int decode(ref DshMessage smsg) {
			TRCP_RENAME_INFO info = new TRCP_RENAME_INFO();
			int r = dsh_lib.DshDecodeS15F5(ref smsg,ref info);
			if(r < 0) return -1;
			rcpid		= Marshal.PtrToStringAnsi(info.rmnsspec);
			new_rcpid	= Marshal.PtrToStringAnsi(info.rmnewns);
			dsh_lib.DshFreeTRCP_RENAME_INFO(ref info);
			return 0;
		}
	} // public class PrilavelRecipeRename
} // namespace ObdeLia
