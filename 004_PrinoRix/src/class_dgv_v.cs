/*
 * Fills a DataGridView with one kind of equipment variable chosen by v_index (0 EC, 1 SV, 2 DV, 3
 * V). show_data fetches the id list from the matching class, sets up the grid through DshDgv,
 * writes one row per id and then sizes the form. refresh_dgv later rewrites the rows from the ids
 * cached by that first call.
 */
using System.Drawing;
using System.Windows.Forms;


namespace PrinoRix
{
	class class_dgv_v
	{
		private const int CLM_NAME = 1;
		private const int CLM_ID = 2;
		private const int CLM_FMT = 3;
		private const int CLM_VAL = 4;

		private uint[] id_list;
		private string[] name_list;

		private const int MAX_VISIBLE_ROW_COUNT = 40;
		private const int CHAR_SIZE = 8;
		private const int ROW_HEIGHT = 16;
		private const int N_CLM = 5;

		private string[] header = { "番号", "名前", "ID", "ﾌｫｰﾏｯﾄ", "  値" };
		private DataGridViewContentAlignment[] align_list = { 	DataGridViewContentAlignment.MiddleCenter,
				                                                DataGridViewContentAlignment.MiddleLeft,
				                                                DataGridViewContentAlignment.MiddleRight,
				                                                DataGridViewContentAlignment.MiddleCenter,
				                                                DataGridViewContentAlignment.MiddleLeft };
		/// <summary>
		/// One width per column, in the same order as header and align_list; all three hold N_CLM
		/// entries.
		/// </summary>
		private int[] clm_size = { 5, 28, 6, 6, 48 };

		private Form caller = null;
		private Form f_dgv = null;
		private DataGridView dgv = null;
		private int v_count = 0;
		private int v_index = 0;

		private ObdeLia.DshV v_class = null;
		private DshDgvLib.DshDgv class_dgv = new DshDgvLib.DshDgv();

		/// <summary>
		/// Indexed by v_index, so v_index must be 0 to 3 or show_data throws on its first line.
		/// </summary>
		private string[] title = {"EC - 装置定数一覧表" ,"SV - 装置状態変数一覧表", "DVVAL - 装置データ変数一覧表","V  - 装置変数"};

		public class_dgv_v(Form caller, Form f_dgv, DataGridView dgv, int v_index)
		{
			this.caller = caller;
			this.f_dgv = f_dgv;
			this.dgv = dgv;
			this.v_index = v_index;
		}

		public void show_data()
		{
			f_dgv.Text = title[v_index];

			get_v_list();

			// The grid always gets at least one row: with no variables a single row is built so
			// disp_data can put the --- placeholder in cell 0,0.
			int dgv_count = v_count;
			if (v_count <= 0) dgv_count = 1;

			class_dgv.InitSet(dgv, N_CLM, dgv_count, CHAR_SIZE, ROW_HEIGHT, MAX_VISIBLE_ROW_COUNT);
			class_dgv.SetHeaderColumnSize(clm_size, header);
			class_dgv.SetColumnAlignment(align_list);
			class_dgv.SetColumnHeaderBackColor(formDgv.CLM_HEADER_BACK_COLOR);
			class_dgv.SetColor(Color.White, Color.Black);
			// Rows must exist before disp_data writes into them, and the form is sized only after
			// the content is in place.
			class_dgv.Draw();

			disp_data();

			adjust_form_size();

			class_dgv.SetColumnColor(0, formDgv.CLM0_BACK_COLOR, Color.Black);
		}

		private void disp_data()
		{
			if (v_count == 0) class_dgv.PutCellData(0, 0, "---");
			else
			{
				ObdeLia.DshV almb = null;
				string[] str = new string[N_CLM];
				// Each row builds its own DshV from the cached id, takes the name, id, format name
				// and value text from it, and disposes it before the next row. The number column
				// is 1-based, so row 0 shows 1.
				for (int i = 0; i < v_count; i++)
				{
					almb = new ObdeLia.DshV(id_list[i]);
					str[0] = (i + 1).ToString();
					str[1] = almb.name;
					str[2] = almb.id.ToString();
					str[3] = ObdeLia.HSMS.get_ic_name(almb.format);
					str[4] = ObdeLia.DshLib.ptr_to_string(almb.value, almb.format);

					class_dgv.PutRowData(i, str);

					almb.Dispose();
				}
			}
		}

		private void adjust_form_size()
		{
			class_dgv.AdjustFormSize(f_dgv, 2, 0, true, false);
		}

		private int get_v_list()
		{
			// Each case asks its class for the id count, then allocates id and name arrays of
			// exactly that size and has the class fill them; with a count of zero the arrays from
			// any earlier call are left as they were.
			switch (v_index)
			{
				case 0: // EC - 装置定数一覧表示
					ObdeLia.DshEC EC_class = new ObdeLia.DshEC();
					v_count = EC_class.get_id_count();
					if (v_count > 0)
					{
						id_list = new uint[v_count];
						name_list = new string[v_count];

						EC_class.get_id_list(id_list, name_list, v_count);
					}
					break;
				case 1: // SV - 装置状態変数一覧表示
					ObdeLia.DshSV SV_class = new ObdeLia.DshSV();
					v_count = SV_class.get_id_count();
					if (v_count > 0)
					{
						id_list = new uint[v_count];
						name_list = new string[v_count];

						SV_class.get_id_list(id_list, name_list, v_count);
					}
					break;
				case 2: // DVVAL - 装置データ変数一覧表示
					ObdeLia.DshDV DV_class = new ObdeLia.DshDV();
					v_count = DV_class.get_id_count();
					if (v_count > 0)
					{
						id_list = new uint[v_count];
						name_list = new string[v_count];

						DV_class.get_id_list(id_list, name_list, v_count);
					}
					break;
				case 3: // V - 装置変数一覧表示
					ObdeLia.DshV V_class = new ObdeLia.DshV();
					v_count = V_class.get_id_count();
					if (v_count > 0)
					{
						id_list = new uint[v_count];
						name_list = new string[v_count];

						V_class.get_id_list(id_list, name_list, v_count);
					}
					V_class.Dispose();
					break;
			}

			return v_count;
		}

		/// <summary>
		/// Only the values are re-read. The id list from the last get_v_list is reused, so
		/// show_data must have run first, and ids added since then are not shown.
		/// </summary>
		public void refresh_dgv()
		{
			class_dgv.ClearAllData();
			disp_data();
		}
	}
}
