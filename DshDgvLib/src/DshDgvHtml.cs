using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Net;
using System.Text;
using System.Windows.Forms;

namespace DshDgvLib
{
	/// <summary>
	/// Saves what a DataGridView shows as an HTML table and opens it.
	/// </summary>
	public class DshDgvHtml
	{
		/// <summary>
		/// Asks for the file to write, offering name; returns "" when the user cancels.
		/// </summary>
		public static string InputHtmFileName(string name)
		{
			using (SaveFileDialog dlg = new SaveFileDialog())
			{
				dlg.FileName = name;
				dlg.Filter = "HTML (*.html;*.htm)|*.html;*.htm|All (*.*)|*.*";
				return dlg.ShowDialog() == DialogResult.OK ? dlg.FileName : "";
			}
		}

		public static void MakeHtmlFile(DataGridView dgv, string file, string title)
		{
			StringBuilder sb = new StringBuilder();
			sb.AppendLine("<html><head><meta charset=\"utf-8\"><title>" + WebUtility.HtmlEncode(title) + "</title></head><body>");
			sb.AppendLine("<h3>" + WebUtility.HtmlEncode(title) + "</h3>");
			sb.AppendLine("<table border=\"1\" cellspacing=\"0\" cellpadding=\"2\">");
			sb.Append("<tr bgcolor=\"" + ColorTranslator.ToHtml(dgv.ColumnHeadersDefaultCellStyle.BackColor) + "\">");
			foreach (DataGridViewColumn c in dgv.Columns)
				sb.Append("<th>" + WebUtility.HtmlEncode(c.HeaderText) + "</th>");
			sb.AppendLine("</tr>");
			foreach (DataGridViewRow r in dgv.Rows)
			{
				sb.Append("<tr>");
				foreach (DataGridViewCell cell in r.Cells)
				{
					DataGridViewCellStyle st = cell.InheritedStyle;
					string align = st.Alignment.ToString().EndsWith("Right") ? "right" : st.Alignment.ToString().EndsWith("Center") ? "center" : "left";
					sb.Append("<td align=\"" + align + "\" bgcolor=\"" + ColorTranslator.ToHtml(st.BackColor) + "\">"
						+ WebUtility.HtmlEncode(cell.Value == null ? "" : cell.Value.ToString()) + "</td>");
				}
				sb.AppendLine("</tr>");
			}
			sb.AppendLine("</table></body></html>");
			File.WriteAllText(file, sb.ToString(), Encoding.UTF8);
		}

		public static void ShowHtml(string file)
		{
			Process.Start(file);
		}
	}
}
