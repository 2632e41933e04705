using System;
using System.Drawing;
using System.Windows.Forms;

namespace DshDgvLib
{
	/// <summary>
	/// Lays out a read-only DataGridView as a fixed table: InitSet makes the columns and rows,
	/// the Set* calls style them, Draw sizes the grid to its columns and visible rows, and
	/// AdjustFormSize fits the form around it.
	/// </summary>
	public class DshDgv
	{
		private DataGridView dgv;
		private int char_size;
		private int row_height;
		private int max_visible_row_count;

		public void InitSet(DataGridView dgv, int n_clm, int n_row, int char_size, int row_height, int max_visible_row_count)
		{
			this.dgv = dgv;
			this.char_size = char_size;
			this.row_height = row_height;
			this.max_visible_row_count = max_visible_row_count;

			dgv.Rows.Clear();
			dgv.Columns.Clear();
			dgv.AllowUserToAddRows = false;
			dgv.AllowUserToDeleteRows = false;
			dgv.ReadOnly = true;
			dgv.RowHeadersVisible = false;
			dgv.EnableHeadersVisualStyles = false;
			dgv.RowTemplate.Height = row_height;
			dgv.ColumnCount = n_clm;
			foreach (DataGridViewColumn c in dgv.Columns)
				c.SortMode = DataGridViewColumnSortMode.NotSortable;
			dgv.RowCount = n_row;
		}

		/// <summary>Widths are in characters of char_size pixels.</summary>
		public void SetHeaderColumnSize(int[] clm_size, string[] header)
		{
			for (int i = 0; i < dgv.ColumnCount; i++)
			{
				dgv.Columns[i].Width = clm_size[i] * char_size;
				dgv.Columns[i].HeaderText = header[i];
			}
		}

		public void SetColumnAlignment(DataGridViewContentAlignment[] align_list)
		{
			for (int i = 0; i < dgv.ColumnCount; i++)
				dgv.Columns[i].DefaultCellStyle.Alignment = align_list[i];
		}

		public void SetColumnHeaderBackColor(Color back)
		{
			dgv.ColumnHeadersDefaultCellStyle.BackColor = back;
		}

		public void SetColumnColor(int clm, Color back, Color fore)
		{
			dgv.Columns[clm].DefaultCellStyle.BackColor = back;
			dgv.Columns[clm].DefaultCellStyle.ForeColor = fore;
		}

		public void SetColor(Color back, Color fore)
		{
			dgv.DefaultCellStyle.BackColor = back;
			dgv.DefaultCellStyle.ForeColor = fore;
		}

		public void PutRowData(int row, string[] data)
		{
			for (int i = 0; i < data.Length && i < dgv.ColumnCount; i++)
				dgv[i, row].Value = data[i];
		}

		public void PutCellData(int clm, int row, string data)
		{
			dgv[clm, row].Value = data;
		}

		public void ClearAllData()
		{
			foreach (DataGridViewRow r in dgv.Rows)
				foreach (DataGridViewCell c in r.Cells)
					c.Value = null;
		}

		/// <summary>
		/// Sizes the grid to all its columns and at most max_visible_row_count rows; beyond that
		/// the grid scrolls.
		/// </summary>
		public void Draw()
		{
			int width = 2;
			foreach (DataGridViewColumn c in dgv.Columns)
				width += c.Width;
			int rows = Math.Min(dgv.RowCount, max_visible_row_count);
			if (dgv.RowCount > max_visible_row_count)
				width += SystemInformation.VerticalScrollBarWidth;
			dgv.Size = new Size(width, dgv.ColumnHeadersHeight + rows * row_height + 2);
			dgv.Refresh();
		}

		/// <summary>
		/// Places the grid margin pixels inside the form (below its menu strip when below_menu)
		/// and sizes the client area around it, with extra_bottom pixels more at the bottom and
		/// room for the form's status strip when with_status.
		/// </summary>
		public void AdjustFormSize(Form form, int margin, int extra_bottom, bool below_menu, bool with_status = false)
		{
			int top = margin;
			int bottom = margin + extra_bottom;
			foreach (Control c in form.Controls)
			{
				if (below_menu && c is MenuStrip) top += c.Height;
				if (with_status && c is StatusStrip) bottom += c.Height;
			}
			dgv.Location = new Point(margin, top);
			form.ClientSize = new Size(dgv.Width + 2 * margin, top + dgv.Height + bottom);
		}
	}
}
