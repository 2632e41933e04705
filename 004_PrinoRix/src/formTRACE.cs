/*
 * A Windows Forms window that manages trace IDs on one piece of equipment. The operator picks or
 * allocates a trace ID, edits its sampling parameters and SVID list, and applies them to a
 * PrilavelTrace object or sends them as S2F23. setup_list fills the ID combo from trace_class and
 * the SVID combo from sv_info. A change of ID selection runs refresh_val, which reads that trace
 * back into the text boxes and the two SVID list boxes. The Set and S2F23 paths both go through
 * set_trinfo, which checks the fields and loads the parameters and SVIDs into trace_class.
 * formTRACE_Load creates trace_class, which every handler uses.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using ObdeLia;


namespace PrinoRix
{
	public class formTRACE : System.Windows.Forms.Form
	{

		/// <summary>
		/// Capacity of both the trace ID arrays and the SVID arrays, passed as the limit to each
		/// get_id_list call.
		/// </summary>
		private const int MAX_ID = 4096;

		/// <summary>
		/// Equipment number handed to DshSV, PrilavelTrace and PrilavelS2F23Send, and used by
		/// FormClosing as the index into formid.fTRACE.
		/// </summary>
		public int   eqid;
		formMain	 fm;
		/// <summary>
		/// Parallel to name_list. Only the first id_count entries are valid, and cbId's item index
		/// maps straight into this array.
		/// </summary>
		string[]     id_list = new string[MAX_ID];
		string[]     name_list = new string[MAX_ID];
		int          id_count = 0;
		PrilavelTrace     trace_class;
		DshSV        sv_info;

		/// <summary>
		/// Parallel arrays for the SVID combo. cbSvId shows svname_list, and its selected index
		/// picks the number from svid_list.
		/// </summary>
		private uint[]   svid_list = new uint[MAX_ID];
		private string[] svname_list = new string[MAX_ID];
		private int svid_count = 0;

		/// <summary>
		/// Copies of four text boxes kept by backup() and put back by restore(), so a selection
		/// change inside setup_list cannot overwrite what the operator typed.
		/// </summary>
		private string dsp = "";
		private string tsmp = "";
		private string repz = "";
		private string scount = "";

		/// <summary>
		/// Filled by reference in send_s2f23 and logged after a successful send.
		/// </summary>
		private int tiaack = 0;

		private System.ComponentModel.IContainer components = null;

		internal System.Windows.Forms.Label label2;
		internal System.Windows.Forms.TextBox txtDsper;
		internal System.Windows.Forms.ComboBox cbId;
		internal System.Windows.Forms.Label label1;
		internal System.Windows.Forms.TextBox txtIndex;
		internal System.Windows.Forms.Label label4;
		internal System.Windows.Forms.Label label6;
		internal System.Windows.Forms.Label label5;
		internal System.Windows.Forms.Button btnQuit;
		internal System.Windows.Forms.Button btnGetList;
		internal System.Windows.Forms.TextBox txtTotSmp;
		internal System.Windows.Forms.Button btnEnable;
		internal System.Windows.Forms.Button btnDel;
		internal System.Windows.Forms.Button btnGet;
		internal System.Windows.Forms.Button btnSet;
		internal System.Windows.Forms.Button btnAlloc;
		internal System.Windows.Forms.ListBox lstSvId;
		internal System.Windows.Forms.ListBox lstSvIdName;
		internal System.Windows.Forms.Label label8;
		internal System.Windows.Forms.Button btnReset;
		internal System.Windows.Forms.Button btnAddSvid;
		internal System.Windows.Forms.Label label7;
		internal System.Windows.Forms.ComboBox cbSvId;
		internal System.Windows.Forms.GroupBox groupBox1;
		internal System.Windows.Forms.TextBox txtRepgsz;
		internal System.Windows.Forms.TextBox txtDsper_time;
		internal System.Windows.Forms.TextBox txtSvCount;
		internal System.Windows.Forms.Label label3;
		internal System.Windows.Forms.Label label9;
		private System.Windows.Forms.GroupBox gbS2F23;
		internal System.Windows.Forms.Button btnS2F23;
		internal System.Windows.Forms.Button btn_AllSet;

		public formTRACE()
		{
			InitializeComponent();
		}

		/* ---------------------------
		 * setup list
		 * --------------------------- */
		private void setup_list(int f) 
		{
			int i, j;

			// Remembers the current selection before the list reload clears it. f == 0 selects the
			// first ID, and any other value restores this index, or the last ID when the list got
			// shorter.
			i = cbId.SelectedIndex;
			if( i == -1 ) i = 0;
			// get_id_list fills id_list and name_list and returns how many entries it wrote.
			id_count = trace_class.get_id_list(id_list, name_list, MAX_ID);
			cbId.Items.Clear();
			if( id_count > 0 ) {
				for(j = 0; j < id_count; j ++) {
					cbId.Items.Add(id_list[j]);
				}
				// Setting SelectedIndex can fire cbId_SelectedIndexChanged, so refresh_val may
				// reload the text boxes here.
				if( f == 0 ) cbId.SelectedIndex = 0;
				else         cbId.SelectedIndex = Math.Min(i, id_count - 1);
			} else {
				// With no IDs the combo shows a placeholder, and i = -1 carries the empty state
				// into the final block.
				cbId.Text = "----";
				cbId.SelectedIndex = -1;
				i = -1;
			}

			/* svid 一覧を作成 */
			cbSvId.Items.Clear();
			// SVIDs come from sv_info, independent of which trace ID is selected.
			svid_count = sv_info.get_id_list(svid_list, svname_list, MAX_ID);
			if( svid_count > 0 ) {
				for(j =0; j < svid_count; j ++) {
					cbSvId.Items.Add(svname_list[j]);
				}
				cbSvId.SelectedIndex = 0;
			} else {
				cbSvId.Text = "----";
			}
			
			// Reapplies the selection after the SVID combo is rebuilt, or the last ID when the list
			// got shorter. With an empty ID list, the selection stays at -1.
			if( f == 0 ) {
				if( i == -1 ) i = 0;
				if( id_count == 0 ) i = -1; 
				cbId.SelectedIndex = Math.Min(i, id_count - 1);
			}
		}

		/* ----------------------------
		 * OutLog()
		 * ---------------------------- */
		private void OutLog(string str)
		{
			DshLog.log( str + "\n");
		}

		/* ---------------------------
		 * trace_class info 表示
		 * --------------------------- */
		void disp_trace_class()
		{
			// Writes the current contents of trace_class to the log, followed by a blank line as a
			// separator.
			disp_trace_info.disp_DshTrace(eqid, ref trace_class);
			OutLog("");
		}

		/* ----------------------------------
		 * formTRACE_Load()
		 * ---------------------------------- */
		private void formTRACE_Load(object sender, System.EventArgs e)
		{
			fm = formMain.fm;

			this.Top  = 0;
			// Places this window at the top of the screen, just to the right of the main form.
			this.Left = fm.Left + fm.Width;

			// When ck_equip() returns true, the S2F23 send group is disabled.
			if( fm.ck_equip() ) {
				gbS2F23.Enabled = false;
			}

			// Default entries. txtDsper is later zero-padded to eight characters by set_trinfo, so
			// "1000" becomes "00001000".
			txtDsper.Text = "1000";
			txtDsper_time.Text = "10";
			txtRepgsz.Text = "3";
			txtSvCount.Text = "1";
			txtTotSmp.Text = "9";

			sv_info = new DshSV(eqid);
			trace_class = new PrilavelTrace(eqid," ");
			setup_list(0);
			sv_info.Dispose();
			if( id_count > 0 ) {
				cbId.SelectedIndex = 0;
			}

		}

		/* ---------------------------------
		 * btnAddSvid_Click()
		 * --------------------------------- */
		private void btnAddSvid_Click(object sender, System.EventArgs e)
		{
			// Adds the chosen SVID to both list boxes together, so row n of lstSvId and row n of
			// lstSvIdName describe the same SVID.
			int	i = cbSvId.SelectedIndex;
			lstSvId.Items.Add(svid_list[i].ToString());
			lstSvIdName.Items.Add(svname_list[i]);
		}

		/* -----------------------------------
		 * btnReset_Click()
		 * ----------------------------------- */
		private void btnReset_Click(object sender, System.EventArgs e)
		{
			// Both lists are cleared together so their rows stay paired.
			lstSvId.Items.Clear();
			lstSvIdName.Items.Clear();
		}

		/* ---------------------------
		 * btnAlloc_Click()
		 * --------------------------- */
		private void btnAlloc_Click(object sender, System.EventArgs e)
		{
			string id = "";
			int    ei;
			string title = "Allocate TraceId ";
			string msg   = "AllocateするTRACEIDを入力してください。";

			// Only a return of 0 from the dialog continues; id receives the text the operator
			// entered.
			ei = dlg_id.DlgBox(title, msg, "TRACE1",ref id);

			if( ei == 0 ) {
				// The allocation result is only logged. The list is reloaded whatever the result.
				ei = trace_class.alloc_id(id);
				OutLog("  trace_class.alloc_id() ei = " + ei.ToString());
				setup_list(1);
				// Starts the new ID with an empty SVID selection.
				btnReset_Click(sender,e);
				// ei is reused as a loop index. Selecting the new ID fires refresh_val, which may
				// repopulate the SVID lists just cleared.
				for(ei = 0; ei < id_count; ei ++) {
					if( id_list[ei] == id ) {
						cbId.SelectedIndex = ei;
						return;
					}
				}
				btnReset_Click(sender, e);
			}
		}

		/* ---------------------------
		 * backup()
		 * --------------------------- */
		private void backup()
		{
			// Only these four boxes are saved. txtDsper is not, so a refresh during setup_list can
			// replace it.
			dsp = txtDsper_time.Text.Trim();
			tsmp = txtTotSmp.Text.Trim();
			repz = txtRepgsz.Text.Trim();
			scount = txtSvCount.Text.Trim();
		}

		/* -----------------------------
		 * restore()
		 * ----------------------------- */
		private void restore()
		{
			txtDsper_time.Text = dsp;
			txtTotSmp.Text = tsmp;
			txtRepgsz.Text = repz;
			txtSvCount.Text = scount;
		}

		/* ------------------------------
		 * btnSet_Click()
		 * ------------------------------ */
		private void btnSet_Click(object sender, System.EventArgs e)
		{
			int ei;

			// Must run before setup_list, because its selection handling may call refresh_val and
			// overwrite the boxes.
			backup();

			/* 一番最近の情報を取得する */
			setup_list(1);
			if (cbId.SelectedIndex < 0) return;
			// The selected ID is given to trace_class before set_trinfo, which clears and reloads
			// the trace info.
			trace_class.set_id(id_list[cbId.SelectedIndex]);
			restore();

			/* 作業用のトレース情報を設定する。 */
			if( set_trinfo() != 0 ) return;

			/* ﾄﾚｰｽ情報を設定する。*/
			ei = trace_class.SetTraceInfo();
			// SetTraceInfo's result is logged, and the trace is displayed whatever that result
			// was.
			OutLog("  trace_class.set()  ei=" + ei.ToString());
			disp_trace_class();
		}

		/* --------------------------
		 * btnGet_Click()
		 * -------------------------- */
		private void btnGet_Click(object sender, System.EventArgs e)
		{
			int  ei;
			setup_list(1);
			if (cbId.SelectedIndex < 0) return;
			ei = trace_class.GetTraceInfo(id_list[cbId.SelectedIndex]);
			OutLog("  trace_class.get() ei = " + ei.ToString());
			// The trace is shown only on a non-negative result.
			if( ei >= 0 ) disp_trace_class();
		}

		/* ---------------------------
		 * btnDel_Click()
		 * --------------------------- */
		private void btnDel_Click(object sender, System.EventArgs e)
		{
			int ei;
			if (cbId.SelectedIndex < 0) return;
			// The ID list is not reloaded here, so cbId still shows the deleted ID until
			// setup_list runs again.
			ei = trace_class.delete(id_list[cbId.SelectedIndex]);
			OutLog("  trace_class.delete() ei = " + ei.ToString());
		}

		/* -----------------------------
		 * btnEnable_Click()
		 * ----------------------------- */
		private void btnEnable_Click(object sender, System.EventArgs e)
		{
			int ei;
			// No ID is passed; enable() acts on whatever state trace_class holds.
			ei = trace_class.enable();
			OutLog("  trace_class.enable() ei = " + ei.ToString());
		}

		/* --------------------------
		 * btnGetList_Click()
		 * -------------------------- */
		private void btnGetList_Click(object sender, System.EventArgs e)
		{
			int i = 0;
			// Logs every known ID with its zero-based position, then rebuilds the combos with the
			// first ID selected.
			id_count = trace_class.get_id_list(id_list, name_list, MAX_ID);
			while( i < id_count ) {
				OutLog("   " 
				+ DshLib.LeftPad(i.ToString(),3) + ". = " 
				+ id_list[i] + "\n");
				i ++;
			}
			setup_list(0);
		}

		/* ---------------------------
		 * set_trinfo()
		 * --------------------------- */
		private int set_trinfo()
		{
			// Cleared first, so an early return below leaves trace_class with no parameters or
			// SVIDs.
			trace_class.clear();

			bool f = false;
			int x = 0;
			// Empty fields are rejected here, and non-numeric text below, so both give -1.
			if( txtDsper_time.Text.Trim() == "" ) {
				f = true;
			}
			if( txtTotSmp.Text.Trim() == "" ) {
				f = true;
			}
			if( txtRepgsz.Text.Trim() == "" ) {
				f = true;
			}
			if( txtSvCount.Text.Trim() == "" ) {
				f = true;
			}
			if( f ) {
				OutLog(" !!-1  設定した情報を確認してください。");
				return(-1);
			}

			// This local hides the dsp field. Shorter text is left-padded to eight characters
			// ("25" becomes "00000025"); longer text is left as it is.
			string dsp = txtDsper.Text.Trim();
			while (dsp.Length < 8) {
				dsp = "0" + dsp;
			}
			// int.TryParse with default styles accepts surrounding spaces, so " 3 " parses, while
			// "3a" fails and returns -1.
			int totsmp, repgsz, svcount;
			if( !int.TryParse(txtTotSmp.Text, out totsmp) || !int.TryParse(txtRepgsz.Text, out repgsz)
				|| !int.TryParse(txtSvCount.Text, out svcount) ) {
				OutLog(" !!-1  設定した情報を確認してください。");
				return(-1);
			}

			// x records the last check that failed: 3 for a zero group size, 4 for a zero count, 5
			// for a count larger than the list. For example, repgsz=0 with svcount=2 and one
			// listed SVID logs x=5.
			f = false;
			if( repgsz == 0 ) {
				f = true;
				x = 3;
			}
			if( svcount == 0 ) {
				f = true;
				x = 4;
			}
			if( svcount > lstSvId.Items.Count ) {
				f = true;
				x = 5;
			}
			if( f ) {
				OutLog(" !!-2 設定した情報を確認してください。 x=" + x.ToString());
				return(-1);
			}

			/* パラメータの設定 */
			trace_class.set_parameter(dsp,totsmp,repgsz);

			// Svid の設定
			uint i, n;
			// Takes the first svcount rows of lstSvId in order and ignores any extra rows. The
			// int-to-uint comparison means a negative count adds nothing.
			for(i = 0; i < svcount; i ++) {
				n = Convert.ToUInt32(lstSvId.Items[(int) i]);
				trace_class.add_svid(n);
			}

			return(0);
		}

		/* ---------------------------
		 * cbId_SelectedIndexChanged()
		 * --------------------------- */
		private void cbId_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			refresh_val();
		}

		/* ------------------------------
		 * refresh_val()
		 * ------------------------------ */
		private void refresh_val()
		{
			int i;
			// With no IDs, SelectedIndex would be -1, so the method returns before indexing
			// id_list.
			if( id_count == 0 ) return;

			// If the read fails, the text boxes and lists keep their old contents.
			i = trace_class.GetTraceInfo(id_list[cbId.SelectedIndex]);
			if( i < 0 ) return;

			txtDsper.Text      = trace_class.dsper;
			txtDsper_time.Text = trace_class.dsper_time.ToString();
			txtTotSmp.Text     = trace_class.total_sample.ToString();
			txtRepgsz.Text     = trace_class.group_size.ToString();
			txtSvCount.Text    = trace_class.svid_count.ToString();

			lstSvId.Items.Clear();
			lstSvIdName.Items.Clear();
			for(i = 0; i < trace_class.svid_count; i ++) {
				lstSvId.Items.Add(trace_class.svid_list[i].ToString());
				// A DshSV is built for each SVID only to look up its name, and is disposed at
				// once.
				DshSV sv = new DshSV(trace_class.svid_list[i]);
				lstSvIdName.Items.Add(sv.name);
				sv.Dispose();
			}
		}

		/* -----------------------------
		 * S2F23 send Callback
		 * ----------------------------- */
		private static PrilavelCallback.callback_s2f23 cback_s2f23 = new PrilavelCallback.callback_s2f23(callback_S2F23);
		/// <summary>
		/// Logs completion status and upara. The acknowledge code is logged only when end_status is
		/// 0, and the callback always returns 0.
		/// </summary>
		private static int callback_S2F23(int eqid, int end_status, ref int tiaack, uint upara) {

			DshLog.log("  ! send_class send_S2F23 Callback() end_status = " 
				+ end_status.ToString() + "\n");
			DshLog.log("    upara  = " + upara.ToString() + "\n");
			/* 正常送信した場合場合は結果を表示 */
			if( end_status == 0 ) {
				DshLog.log("    tiaack = " + tiaack.ToString() + "\n");
			}
			return(0);
		}

		/* ---------------------------------
		 * btn_AllSet_Click()
		 * --------------------------------- */
		private void btn_AllSet_Click(object sender, System.EventArgs e)
		{
			int i, j;
			uint svid;

			/* svid 一覧を作成 */
			DshSV  sv = new DshSV(eqid);

			lstSvId.Items.Clear();
			lstSvIdName.Items.Clear();
			i = j = 0;
			// Walks the SVIDs loaded by the last setup_list and lists only those whose format is
			// not 0. The count j then goes into txtSvCount, so set_trinfo accepts it.
			for(i = 0; i < svid_count; i ++) {
				svid = svid_list[i];
				sv.set_id(svid);
				if( sv.format != 0 ) {
					lstSvId.Items.Add(svid_list[i].ToString());
					lstSvIdName.Items.Add(svname_list[i]);
					j ++;
				}
			}
			OutLog(" # of SVID = " + j.ToString());

			txtSvCount.Text = j.ToString();
		}

		/* ----------------------------
		 * btnS2F23_Click()
		 * ---------------------------- */
		private void btnS2F23_Click(object sender, EventArgs e) {

			// Passed unchanged as the last argument of send_s2f23.
			uint sfcd = 0;			// ﾄﾚｰｽ情報送信
			string title = "トレース情報送信 [S2F23 Trace Initialize Send]";
			string msg = "トレース情報をEquipmentに送信します。\n";
			msg += "よろしいですか。";
			// The send continues only if the confirmation dialog returns 0.
			int ei = dlg_Yn.DlgBox(title, msg);
			if( ei != 0 ) return;

			/* 作業用のトレース情報を設定する。 */
			if (cbId.SelectedIndex < 0) return;
			// Same preparation as btnSet_Click, but without reloading the list or restoring the
			// text boxes.
			trace_class.set_id(id_list[cbId.SelectedIndex]);
			if( set_trinfo() != 0 ) return;

			// The completion result arrives through cback_s2f23, not through ei.
			PrilavelS2F23Send s2f23_class = new PrilavelS2F23Send(eqid);
			s2f23_class.set_info(ref trace_class);
			// A non-zero return is logged as an error. A zero return logs the tiaack written into
			// the field.
			ei = s2f23_class.send_s2f23(ref tiaack, cback_s2f23, sfcd);

			if( ei != 0 ) {
				DshLog.log("  send_S2F23 send_TIA() ei = " + ei.ToString() + " (err)");
				return;
			 }
			/* 正常送信した場合場合は結果を表示 */
			DshLog.log("  send_S2F23 send_TIA() ei = " + ei.ToString() + 
				" tiaack = " + tiaack.ToString());
		}

		/// <summary>
		/// Builds and places the controls. It also connects cbId's selection change, every button
		/// click, Load and FormClosing to their handlers.
		/// </summary>
		private void InitializeComponent()
		{
			this.label2 = new System.Windows.Forms.Label();
			this.txtDsper = new System.Windows.Forms.TextBox();
			this.cbId = new System.Windows.Forms.ComboBox();
			this.label1 = new System.Windows.Forms.Label();
			this.txtIndex = new System.Windows.Forms.TextBox();
			this.label4 = new System.Windows.Forms.Label();
			this.label6 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.btnQuit = new System.Windows.Forms.Button();
			this.btnGetList = new System.Windows.Forms.Button();
			this.txtTotSmp = new System.Windows.Forms.TextBox();
			this.btnEnable = new System.Windows.Forms.Button();
			this.btnDel = new System.Windows.Forms.Button();
			this.btnGet = new System.Windows.Forms.Button();
			this.btnSet = new System.Windows.Forms.Button();
			this.btnAlloc = new System.Windows.Forms.Button();
			this.lstSvId = new System.Windows.Forms.ListBox();
			this.lstSvIdName = new System.Windows.Forms.ListBox();
			this.label8 = new System.Windows.Forms.Label();
			this.btnReset = new System.Windows.Forms.Button();
			this.btnAddSvid = new System.Windows.Forms.Button();
			this.label7 = new System.Windows.Forms.Label();
			this.cbSvId = new System.Windows.Forms.ComboBox();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.txtRepgsz = new System.Windows.Forms.TextBox();
			this.txtDsper_time = new System.Windows.Forms.TextBox();
			this.txtSvCount = new System.Windows.Forms.TextBox();
			this.label3 = new System.Windows.Forms.Label();
			this.label9 = new System.Windows.Forms.Label();
			this.gbS2F23 = new System.Windows.Forms.GroupBox();
			this.btnS2F23 = new System.Windows.Forms.Button();
			this.btn_AllSet = new System.Windows.Forms.Button();
			this.groupBox1.SuspendLayout();
			this.gbS2F23.SuspendLayout();
			this.SuspendLayout();
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(4, 48);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(90, 19);
			this.label2.TabIndex = 9;
			this.label2.Text = "DSPER(x 10ms)";
			// 
			// txtDsper
			// 
			this.txtDsper.Location = new System.Drawing.Point(96, 48);
			this.txtDsper.Name = "txtDsper";
			this.txtDsper.Size = new System.Drawing.Size(72, 19);
			this.txtDsper.TabIndex = 8;
			this.txtDsper.Text = "222222";
			this.txtDsper.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// cbId
			// 
			this.cbId.Location = new System.Drawing.Point(72, 16);
			this.cbId.Name = "cbId";
			this.cbId.Size = new System.Drawing.Size(168, 20);
			this.cbId.TabIndex = 7;
			this.cbId.Text = "comboBox1";
			this.cbId.SelectedIndexChanged += new System.EventHandler(this.cbId_SelectedIndexChanged);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 16);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(56, 16);
			this.label1.TabIndex = 6;
			this.label1.Text = "TRID選択";
			// 
			// txtIndex
			// 
			this.txtIndex.Location = new System.Drawing.Point(120, 358);
			this.txtIndex.Name = "txtIndex";
			this.txtIndex.Size = new System.Drawing.Size(32, 19);
			this.txtIndex.TabIndex = 88;
			this.txtIndex.Text = "0";
			this.txtIndex.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(4, 96);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(68, 16);
			this.label4.TabIndex = 13;
			this.label4.Text = "SV-COUNT";
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(176, 72);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(72, 16);
			this.label6.TabIndex = 17;
			this.label6.Text = "REPGSZ";
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(176, 48);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(88, 16);
			this.label5.TabIndex = 15;
			this.label5.Text = "DSPER_TIME";
			// 
			// btnQuit
			// 
			this.btnQuit.Location = new System.Drawing.Point(248, 486);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(56, 24);
			this.btnQuit.TabIndex = 90;
			this.btnQuit.Text = "閉じる";
			this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
			// 
			// btnGetList
			// 
			this.btnGetList.Location = new System.Drawing.Point(216, 358);
			this.btnGetList.Name = "btnGetList";
			this.btnGetList.Size = new System.Drawing.Size(88, 24);
			this.btnGetList.TabIndex = 87;
			this.btnGetList.Text = "IDﾘｽﾄ表示";
			this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
			// 
			// txtTotSmp
			// 
			this.txtTotSmp.Location = new System.Drawing.Point(96, 72);
			this.txtTotSmp.Name = "txtTotSmp";
			this.txtTotSmp.Size = new System.Drawing.Size(72, 19);
			this.txtTotSmp.TabIndex = 10;
			this.txtTotSmp.Text = "textBox2";
			this.txtTotSmp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// btnEnable
			// 
			this.btnEnable.Location = new System.Drawing.Point(8, 486);
			this.btnEnable.Name = "btnEnable";
			this.btnEnable.Size = new System.Drawing.Size(106, 24);
			this.btnEnable.TabIndex = 82;
			this.btnEnable.Text = "ﾄﾚｰｽ開始（Man)";
			this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
			// 
			// btnDel
			// 
			this.btnDel.Location = new System.Drawing.Point(8, 454);
			this.btnDel.Name = "btnDel";
			this.btnDel.Size = new System.Drawing.Size(106, 24);
			this.btnDel.TabIndex = 81;
			this.btnDel.Text = "TRID削除";
			this.btnDel.Click += new System.EventHandler(this.btnDel_Click);
			// 
			// btnGet
			// 
			this.btnGet.Location = new System.Drawing.Point(8, 422);
			this.btnGet.Name = "btnGet";
			this.btnGet.Size = new System.Drawing.Size(106, 24);
			this.btnGet.TabIndex = 80;
			this.btnGet.Text = "ﾄﾚｰｽ情報取得";
			this.btnGet.Click += new System.EventHandler(this.btnGet_Click);
			// 
			// btnSet
			// 
			this.btnSet.Location = new System.Drawing.Point(8, 390);
			this.btnSet.Name = "btnSet";
			this.btnSet.Size = new System.Drawing.Size(106, 24);
			this.btnSet.TabIndex = 79;
			this.btnSet.Text = "ﾄﾚｰｽ情報設定";
			this.btnSet.Click += new System.EventHandler(this.btnSet_Click);
			// 
			// btnAlloc
			// 
			this.btnAlloc.Location = new System.Drawing.Point(8, 358);
			this.btnAlloc.Name = "btnAlloc";
			this.btnAlloc.Size = new System.Drawing.Size(106, 24);
			this.btnAlloc.TabIndex = 78;
			this.btnAlloc.Text = "新規TRID登録";
			this.btnAlloc.Click += new System.EventHandler(this.btnAlloc_Click);
			// 
			// lstSvId
			// 
			this.lstSvId.ItemHeight = 12;
			this.lstSvId.Location = new System.Drawing.Point(208, 214);
			this.lstSvId.Name = "lstSvId";
			this.lstSvId.Size = new System.Drawing.Size(88, 124);
			this.lstSvId.TabIndex = 77;
			// 
			// lstSvIdName
			// 
			this.lstSvIdName.ItemHeight = 12;
			this.lstSvIdName.Location = new System.Drawing.Point(24, 214);
			this.lstSvIdName.Name = "lstSvIdName";
			this.lstSvIdName.Size = new System.Drawing.Size(184, 124);
			this.lstSvIdName.TabIndex = 76;
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(154, 195);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(112, 16);
			this.label8.TabIndex = 75;
			this.label8.Text = "SVID ﾘｽﾄ(設定用）";
			// 
			// btnReset
			// 
			this.btnReset.Location = new System.Drawing.Point(178, 162);
			this.btnReset.Name = "btnReset";
			this.btnReset.Size = new System.Drawing.Size(105, 23);
			this.btnReset.TabIndex = 74;
			this.btnReset.Text = "SVIDﾘｽﾄのﾘｾｯﾄ";
			this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
			// 
			// btnAddSvid
			// 
			this.btnAddSvid.Location = new System.Drawing.Point(24, 160);
			this.btnAddSvid.Name = "btnAddSvid";
			this.btnAddSvid.Size = new System.Drawing.Size(106, 23);
			this.btnAddSvid.TabIndex = 73;
			this.btnAddSvid.Text = "SVIDをﾘｽﾄに追加";
			this.btnAddSvid.Click += new System.EventHandler(this.btnAddSvid_Click);
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(8, 134);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(56, 16);
			this.label7.TabIndex = 71;
			this.label7.Text = "SVID選択";
			// 
			// cbSvId
			// 
			this.cbSvId.Location = new System.Drawing.Point(72, 134);
			this.cbSvId.Name = "cbSvId";
			this.cbSvId.Size = new System.Drawing.Size(168, 20);
			this.cbSvId.TabIndex = 72;
			this.cbSvId.Text = "comboBox1";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.txtRepgsz);
			this.groupBox1.Controls.Add(this.txtDsper_time);
			this.groupBox1.Controls.Add(this.txtSvCount);
			this.groupBox1.Controls.Add(this.label3);
			this.groupBox1.Controls.Add(this.txtTotSmp);
			this.groupBox1.Controls.Add(this.label2);
			this.groupBox1.Controls.Add(this.txtDsper);
			this.groupBox1.Controls.Add(this.cbId);
			this.groupBox1.Controls.Add(this.label1);
			this.groupBox1.Controls.Add(this.label4);
			this.groupBox1.Controls.Add(this.label6);
			this.groupBox1.Controls.Add(this.label5);
			this.groupBox1.Location = new System.Drawing.Point(2, 6);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(326, 120);
			this.groupBox1.TabIndex = 70;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Trace情報";
			// 
			// txtRepgsz
			// 
			this.txtRepgsz.Location = new System.Drawing.Point(248, 72);
			this.txtRepgsz.Name = "txtRepgsz";
			this.txtRepgsz.Size = new System.Drawing.Size(72, 19);
			this.txtRepgsz.TabIndex = 16;
			this.txtRepgsz.Text = "textBox5";
			this.txtRepgsz.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// txtDsper_time
			// 
			this.txtDsper_time.Location = new System.Drawing.Point(248, 48);
			this.txtDsper_time.Name = "txtDsper_time";
			this.txtDsper_time.Size = new System.Drawing.Size(72, 19);
			this.txtDsper_time.TabIndex = 14;
			this.txtDsper_time.Text = "textBox4";
			this.txtDsper_time.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// txtSvCount
			// 
			this.txtSvCount.Location = new System.Drawing.Point(96, 96);
			this.txtSvCount.Name = "txtSvCount";
			this.txtSvCount.Size = new System.Drawing.Size(72, 19);
			this.txtSvCount.TabIndex = 12;
			this.txtSvCount.Text = "textBox3";
			this.txtSvCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(4, 72);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(52, 16);
			this.label3.TabIndex = 11;
			this.label3.Text = "TOTSMP";
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(120, 342);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(40, 16);
			this.label9.TabIndex = 89;
			this.label9.Text = "index";
			// 
			// gbS2F23
			// 
			this.gbS2F23.Controls.Add(this.btnS2F23);
			this.gbS2F23.Location = new System.Drawing.Point(120, 422);
			this.gbS2F23.Name = "gbS2F23";
			this.gbS2F23.Size = new System.Drawing.Size(189, 56);
			this.gbS2F23.TabIndex = 92;
			this.gbS2F23.TabStop = false;
			this.gbS2F23.Text = "ﾄﾚｰｽ条件設定S2F23";
			// 
			// btnS2F23
			// 
			this.btnS2F23.Location = new System.Drawing.Point(49, 21);
			this.btnS2F23.Name = "btnS2F23";
			this.btnS2F23.Size = new System.Drawing.Size(88, 24);
			this.btnS2F23.TabIndex = 87;
			this.btnS2F23.Text = "S2F23送信";
			this.btnS2F23.Click += new System.EventHandler(this.btnS2F23_Click);
			// 
			// btn_AllSet
			// 
			this.btn_AllSet.Location = new System.Drawing.Point(24, 188);
			this.btn_AllSet.Name = "btn_AllSet";
			this.btn_AllSet.Size = new System.Drawing.Size(106, 23);
			this.btn_AllSet.TabIndex = 93;
			this.btn_AllSet.Text = "全SVID設定";
			this.btn_AllSet.Click += new System.EventHandler(this.btn_AllSet_Click);
			// 
			// formTRACE
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(328, 517);
			this.Controls.Add(this.btn_AllSet);
			this.Controls.Add(this.gbS2F23);
			this.Controls.Add(this.txtIndex);
			this.Controls.Add(this.btnQuit);
			this.Controls.Add(this.btnGetList);
			this.Controls.Add(this.btnEnable);
			this.Controls.Add(this.btnDel);
			this.Controls.Add(this.btnGet);
			this.Controls.Add(this.btnSet);
			this.Controls.Add(this.btnAlloc);
			this.Controls.Add(this.lstSvId);
			this.Controls.Add(this.lstSvIdName);
			this.Controls.Add(this.label8);
			this.Controls.Add(this.btnReset);
			this.Controls.Add(this.btnAddSvid);
			this.Controls.Add(this.label7);
			this.Controls.Add(this.cbSvId);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.label9);
			this.Name = "formTRACE";
			this.Text = "formTRACE";
			this.Load += new System.EventHandler(this.formTRACE_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formTRACE_FormClosing);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.gbS2F23.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		/// <summary>
		/// 使用されているリソースに後処理を実行します。
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only the designer container is disposed here, and only when called through
			// Dispose().
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void formTRACE_FormClosing(object sender, FormClosingEventArgs e) {
			// Frees this equipment's slot in formid.fTRACE and re-enables the main form's Trace
			// button.
			formid.fTRACE[eqid] = null;
			fm.btnTrace.Enabled = true;
		}
		private void btnQuit_Click(object sender, System.EventArgs e) {
			// Close() raises FormClosing, which does the cleanup.
			Close();
		}

	}
}
