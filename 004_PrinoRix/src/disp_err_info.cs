/*
 * Logs one error entry with a 1-based number, so index 0 prints 1, and reads errtext as an ANSI
 * string from its native pointer.
 */
using System;

namespace PrinoRix
{
	class disp_err_info
	{
		private static void OutLog(String str)
		{
			DshLog.log(str + "\n");
		}

        public static void disp_TERR_INFO(int i, ref ObdeLia.TERR_INFO info)
		{
			i++;

			String errtext = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(info.errtext);

			OutLog("    " + i.ToString() + ". errcode = " + info.errcode.ToString());
			OutLog("       errtext = " + errtext);
		}
	}
}
