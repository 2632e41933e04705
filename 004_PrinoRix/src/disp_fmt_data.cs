/*
 * Holds only a private helper that logs one string followed by a newline.
 */
using System;

namespace PrinoRix
{
	class disp_fmt_data
	{
		private static void OutLog(String str)
		{
			DshLog.log(str + "\n");
		}
	}
}
