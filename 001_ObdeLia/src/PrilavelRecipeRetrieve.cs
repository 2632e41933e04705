/*
 * Holds the recipe id and security code decoded from an S15F17 message. decode copies both out of
 * the native structure and frees it. Construction and disposal log trace code 0x40.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ConstrainedExecution;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;


namespace ObdeLia
{
	///	<summary> Recipe Retrieve class </SUMMARY>
	public class DshRecipeRetrieve : IDisposable
	{
		public string	rcpid;
		public int		seccode;

		private bool	disposed = false;

		public DshRecipeRetrieve() { new_up(); }
		public DshRecipeRetrieve(string rcpid, int seccode) { this.rcpid = rcpid; this.seccode = seccode; new_up(); }
		~DshRecipeRetrieve() { Dispose(); PrilavelDebug.OutLogN(0x40,-1); }
		public void	Dispose() {
			if(!disposed) {
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(0x40,0);
			}
		}
		private void new_up() { PrilavelDebug.OutLogN(0x40,1); }
		static public void reset_count() { PrilavelDebug.reset_trace_count(0x40); }
		static public int get_trace_count(ref int nc,ref int dc,ref int fc) { return PrilavelDebug.get_trace_count(0x40,ref nc,ref dc,ref fc); }

		/// <summary>
		/// Returns -1 with the fields untouched on decode failure. The native info is freed only
		/// after the copy.
		/// </summary>
		public int decode(ref DshMessage smsg) {
			TRCP_RETRIEVE_INFO info = new TRCP_RETRIEVE_INFO();
			int r = dsh_lib.DshDecodeS15F17(ref smsg,ref info);
			if(r < 0) return -1;
			rcpid = Marshal.PtrToStringAnsi(info.rcpspec);
			seccode = info.seccode;
			dsh_lib.DshFreeTRCP_RETRIEVE_INFO(ref info);
			return 0;
		}
	} // public class PrilavelRecipeRetrieve
} // namespace ObdeLia
