using System.Windows.Forms;

namespace DshTool {

/// <summary>
/// File dialogs shared by the tool windows.
/// </summary>
public static class class_dialog	{

		/// <summary>
		/// Opens a file dialog starting at fname and returns the chosen path, or "" on cancel.
		/// The title falls back to caption when it is empty.
		/// </summary>
		public static string open_dlg(string title, string fname, string caption, string filter)
		{
			OpenFileDialog dlg = new OpenFileDialog();
			dlg.Title = (title != "") ? title : caption;
			dlg.FileName = fname;
			dlg.Filter = filter;
			string file = "";
			if (dlg.ShowDialog() == DialogResult.OK)
			{
				file = dlg.FileName;
			}
			dlg.Dispose();
			return file;
		}
}
}
