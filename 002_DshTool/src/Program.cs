/*
 * Enables visual styles, then runs formMain as the application's main window until it closes.
 */
using System;
using System.Windows.Forms;

namespace DshTool {

	internal static class Program
	{
		[STAThread]
		private static void Main()
		{
			Application.EnableVisualStyles();
			Application.SetCompatibleTextRenderingDefault(false);
			Application.Run(new formMain());
		}
	}
}
