// Stand-in for the engine's tool programs that DshTool starts and that cannot be had here:
// DshGemSet.exe (equipment-definition editor), DshSetCommDef.exe (HSMS communication-definition
// editor) and DshSeeBackup.exe (backup-file viewer); also for logmon2.exe, the HSMS log monitor
// that the simulators start with a local address. Each is this one window, named after its exe,
// showing the arguments it was started with.
using System;
using System.Reflection;
using System.Windows.Forms;

static class ToolWindow
{
	[STAThread]
	static void Main(string[] args)
	{
		string name = Assembly.GetEntryAssembly().GetName().Name;
		Form f = new Form();
		f.Text = name;
		Label l = new Label();
		l.Dock = DockStyle.Fill;
		l.Text = name + ".exe (stand-in)\r\n" + string.Join(" ", args);
		f.Controls.Add(l);
		Application.Run(f);
	}
}
