/*
 * Holds the recipe id and command code decoded from an S15F3 message. decode fills both fields
 * from the native structure and then frees it. Construction and disposal log trace code 0x3E.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ConstrainedExecution;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;


namespace ObdeLia
{
	///	<summary> Recipe Name Action class. </SUMMARY>
	public class DshRecipeNameAction : IDisposable
	{
		public string	rcpid;
		public int		cmd;

		private bool			disposed = false;

		public DshRecipeNameAction() { new_up(); }
		public DshRecipeNameAction(string rcpid, int cmd) { this.rcpid = rcpid; this.cmd = cmd; new_up(); }
		~DshRecipeNameAction() { Dispose(); PrilavelDebug.OutLogN(0x3E,-1); }
		public void	Dispose() {
			if(!disposed) {
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(0x3E,0);
			}
		}
		private void new_up() { PrilavelDebug.OutLogN(0x3E,1); }
		static public void reset_count() { PrilavelDebug.reset_trace_count(0x3E); }
		static public int get_trace_count(ref int nc,ref int dc,ref int fc) { return PrilavelDebug.get_trace_count(0x3E,ref nc,ref dc,ref fc); }

		/// <summary>
		/// On a decode failure it returns -1 and leaves rcpid and cmd unchanged. On success the
		/// native structure is freed after both fields are copied.
		/// </summary>
		public int decode(ref DshMessage smsg) {
			TRCP_ACT_INFO info = new TRCP_ACT_INFO();
			int r = dsh_lib.DshDecodeS15F3(ref smsg,ref info);
			if(r < 0) return -1;
			rcpid = Marshal.PtrToStringAnsi(info.rmnsspec);
			cmd = info.rmnscmd;
			dsh_lib.DshFreeTRCP_ACT_INFO(ref info);
			return 0;
		}
	} // public class PrilavelRecipeNameAction
} // namespace ObdeLia
