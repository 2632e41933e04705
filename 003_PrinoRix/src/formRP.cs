/*
 * Provides a per-equipment window for inspecting and defining reports. It loads the locally known
 * RPIDs and VIDs into combo boxes, logs a selected report's name, content and linked VIDs,
 * requests one report with S6F19, and builds S2F33 definitions step by step. The query handlers
 * first call get_id, which points the shared obj_info at the selected RPID before its fields are
 * read. The S2F33 builder is a state machine in set_flag, driven by btnInit or btnNewRpid, then
 * btnInitLink and btnAddVid for each report, then btnS2F33. Sends either go out asynchronously
 * with a static callback or block, depending on formMain's send mode.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using ObdeLia;

namespace PrinoRix
{
	public class formRP : System.Windows.Forms.Form
	{
		/// <summary>
		/// Capacity of every ID and name array below, passed to get_id_list as the upper bound on
		/// entries returned.
		/// </summary>
		private const int MAX_ID = 4096;
		//
		public int eqid;
		private formMain fm;
		//
		uint[] id_list = new uint[MAX_ID];
		string[] name_list = new string[MAX_ID];
		/// <summary>
		/// Number of valid entries in the parallel arrays id_list and name_list; cbId item i maps
		/// to id_list[i].
		/// </summary>
		int id_count;
		//
		uint[] vid_list = new uint[MAX_ID];
		string[] vname_list = new string[MAX_ID];
		int vid_count;
		//
		DshReport obj_info;
		PrilavelRpContent rspinfo;
		/// <summary>
		/// Report list under construction; replaced by each list init, all-send or all-delete, and
		/// disposed after btnS2F33 runs.
		/// </summary>
		DshS2F33Send s2f33_info;
		//
		uint cur_rpid = 0;
		/// <summary>
		/// 1 when the list uses the RPID typed in txtNewRpid; decides which RPID btnInitLink adds
		/// and which cbId entry is reselected after sending.
		/// </summary>
		int newid_flag = 0;
		/// <summary>
		/// Builder state: 0 nothing started, 1 ready for a link init, 2 adding VIDs to the current
		/// report, 3 ready to send.
		/// </summary>
		int set_flag = 0;
		/// <summary>
		/// rp_count reports are planned and cr_count are finished; v_count VIDs are planned for the
		/// current report and cv_count are added.
		/// </summary>
		int rp_count = 0;
		int cr_count = 0;
		int v_count = 0;
		int cv_count = 0;
		//
		int drack = 0;
		//
		formDgv f_dgv = null;
		//
		internal System.Windows.Forms.Label label2;
		internal System.Windows.Forms.Button getAllRpid;
		internal System.Windows.Forms.Button btnGetRpid;
		internal System.Windows.Forms.Button btnName;
		internal System.Windows.Forms.Button btnQuit;
		internal System.Windows.Forms.Button btnGetList;
		internal System.Windows.Forms.ComboBox cbId;
		internal System.Windows.Forms.Label label1;
		internal System.Windows.Forms.ComboBox cbOrder;
		internal System.Windows.Forms.Label label3;
		internal System.Windows.Forms.Button btnS6F19;
		private System.Windows.Forms.GroupBox gbS2F33;
		private System.Windows.Forms.ComboBox cbOrderP;
		private System.Windows.Forms.ListBox lstVid;
		internal System.Windows.Forms.Label label13;
		internal System.Windows.Forms.Button btnS2F33;
		internal System.Windows.Forms.Button btnAddVid;
		internal System.Windows.Forms.ComboBox cbVid;
		internal System.Windows.Forms.Label label12;
		internal System.Windows.Forms.Label label11;
		internal System.Windows.Forms.TextBox txtVidCount;
		internal System.Windows.Forms.Label label10;
		internal System.Windows.Forms.Label label9;
		internal System.Windows.Forms.Button btnInitLink;
		internal System.Windows.Forms.Label label8;
		internal System.Windows.Forms.Label label7;
		internal System.Windows.Forms.TextBox txtCount;
		internal System.Windows.Forms.Label label6;
		internal System.Windows.Forms.Button btnInit;
		internal System.Windows.Forms.Label label5;
		internal System.Windows.Forms.Button btnGetContent;
		internal System.Windows.Forms.Button btnS2F33AllSend;
		internal System.Windows.Forms.Button btnS2F33AllDel;
		internal System.Windows.Forms.TextBox txtNewRpid;
		internal System.Windows.Forms.Label label4;
		internal System.Windows.Forms.Button btnNewRpid;
		internal System.Windows.Forms.Button btnRefresh;
		internal System.Windows.Forms.Button btnShowDgv;
		private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Static fields keep one delegate instance per message, reused for every asynchronous send
        /// and still referenced while a reply is pending.
        /// </summary>
        private static ObdeLia.PrilavelCallback.callback_s6f19 cback_s6f19 = new ObdeLia.PrilavelCallback.callback_s6f19(formRP.callback_S6F19);
        private static ObdeLia.PrilavelCallback.callback_s2f33 cback_s2f33 = new ObdeLia.PrilavelCallback.callback_s2f33(formRP.callback_S2F33);

		public formRP()
		{
			InitializeComponent();
		}
		private void formRP_Load(object sender, System.EventArgs e)
		{
			// The main form must already exist, because position and the equipment check are taken
			// from it.
			fm = formMain.fm;
			//■　位置決定
			this.Top = 0;
			this.Left = formMain.fm.Left+formMain.fm.Width;
			//
			if (fm.ck_equip()){
				//親機
				btnS6F19.Enabled=false;
				label3.Enabled = false;
				gbS2F33.Enabled = false;
			}
			cbOrder.SelectedIndex = 0;
			// Created before setup_list, which reads the RPID table through it.
			obj_info = new DshReport(eqid,0);
			setup_list();
			cbOrderP.SelectedIndex = 0;
		}
		private void formRP_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			formid.fRP[eqid] = null;
			//コントロールスイッチをＯＮにする
			formMain.fm.btnRp.Enabled = true;
			post_closing();
			//
			class_form_info.reset_form_info(eqid,7);
		}
		private void btnQuit_Click(object sender, System.EventArgs e)
		{
			Close();
		}
		private void OutLog(string str)
		{
			DshLog.log(str + "\r\n");
		}
		/// <summary>
		/// Refills both combo boxes from the local RPID and VID tables; an empty table leaves its
		/// box with no selection.
		/// </summary>
		private void setup_list()
		{
			id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);
			cbId.Items.Clear();
			if (id_count > 0){
				for (int i=0;i<id_count;i++){
					cbId.Items.Add(name_list[i]);
				}
				cbId.SelectedIndex = 0;				
			}
			DshV v_info = new DshV(eqid,0);
			vid_count = v_info.get_id_list(vid_list, vname_list, MAX_ID);
			cbVid.Items.Clear();
			if (vid_count > 0){
				for (int i=0;i<vid_count;i++){
					cbVid.Items.Add(vname_list[i]);
				}
				cbVid.SelectedIndex = 0;				
			}else{
				cbId.Text = "";
			}

		}
		/// <summary>
		/// Returns 0 with an empty list; otherwise sets obj_info to the selected RPID so that name,
		/// v_count and vid_list read afterwards describe that report.
		/// </summary>
		private uint get_id()
		{
			if(id_count == 0){
				cbId.Text = "";
				return 0;
			}
			uint id= id_list[cbId.SelectedIndex];
			//rpid設定
			obj_info.set_rpid(id);
			if (! obj_info.valid){
				OutLog("!! rpid invalid");
			}else{
				OutLog("** rpid = " + id.ToString() + " " + name_list[cbId.SelectedIndex]);
			}
			return id;
		}
		private void btnGetList_Click(object sender, System.EventArgs e)
		{
			OutLog("----- RPID List -----");
			uint id = get_id();
			// Reloads the table into the shared arrays without changing id_count, so the returned
			// count bounds the loop.
			int count = obj_info.get_id_list(id_list, name_list, MAX_ID);
			for (int i=0;i<count;i++){
				OutLog("   " + DshLib.LeftPad(i.ToString(),3) + ". = " +
					DshLib.LeftPad(id_list[i].ToString(),5) + " " + name_list[i] + "\n");
			}
		}

		private void btnGetContent_Click(object sender, System.EventArgs e)
		{
			uint id = get_id();
			//
			PrilavelRpContent content  = new PrilavelRpContent(eqid,id);
			// Only a non-negative result is displayed.
			int ei = obj_info.get_content(ref content);
			if (ei >= 0){
				disp_ce_info.disp_DshRpContent(eqid,ref content);
			}else{
				OutLog("  !! get_content error");
			}

		}
		private void btnName_Click(object sender, System.EventArgs e)
		{
			uint id = get_id();
			OutLog("    name = " + obj_info.name);
		}
		private void btnGetRpid_Click(object sender, System.EventArgs e)
		{
			OutLog("----- Link VID -----");
			int ord= cbOrder.SelectedIndex;
			uint id = get_id();
			// cbOrder offers 0–15, but only positions below the selected report's v_count hold a
			// VID.
			if (ord >= obj_info.v_count){
				OutLog("  !! order " + ord.ToString() + " - vid not exists");
			}else{
				OutLog("  order-" + ord.ToString() + " vid = " +
					DshLib.LeftPad(obj_info.vid_list[ord].ToString(),5) + " "+obj_info.vname_list[ord]);
			}
		}
		private void getAllRpid_Click(object sender, System.EventArgs e)
		{
			OutLog("----- All Link VID -----");
			uint id = get_id();
			OutLog("   vcount = " + obj_info.v_count);
			for (int ord = 0;ord < obj_info.v_count;ord++){
				OutLog("  "+ord+".  vid=" + DshLib.LeftPad(obj_info.vid_list[ord].ToString(),5) + " "+
					obj_info.vname_list[ord]);
			}
		}

		private void btnS6F19_Click(object sender, System.EventArgs e)
		{
			int ei;
			// With no report selected, for example when none is defined, nothing is sent.
			if (cbId.SelectedIndex < 0) return;
			rspinfo = new PrilavelRpContent(eqid);
			PrilavelS6F19Send s6f19_info = new PrilavelS6F19Send(eqid);
			uint id = id_list[cbId.SelectedIndex];
			// Mode 0 sends asynchronously and callback_S6F19 receives the reply with 619 as the
			// user parameter. Otherwise send_wait blocks, and the content is shown here when the
			// result is zero.
			if (formMain.fm.get_send_mode() == 0){
				ei = s6f19_info.send(id,ref rspinfo,cback_s6f19,619);
				OutLog("  s6f19_info.send() ei = " + ei);
				s6f19_info.Dispose();
			}else{
				ei = s6f19_info.send_wait(id,ref rspinfo);
				OutLog("  S6F19 send_wait() ei = " + ei);
				if (ei == 0){
					disp_ce_info.disp_DshRpContent(eqid,ref rspinfo);
					rspinfo.Dispose();
				}
			}
  		}
		private static int callback_S6F19(int eqid,int end_status,ref PrilavelRpContent rspinfo,uint upara)
		{
			DshLog.log("  ! send_class send_S6F19 Callback() end_status = " + end_status +"\n");
			DshLog.log("    upara = " + upara +"\n");
			if (end_status == 0){
				disp_ce_info.disp_DshRpContent(eqid,ref rspinfo);
			}
			// The response is disposed whatever end_status is, as the callback is its last use on
			// the asynchronous path.
			rspinfo.Dispose();
			return 0;
		}
		/// <summary>
		/// Starts a list for the typed RPID. Convert throws on non-numeric text, before any state
		/// changes.
		/// </summary>
		private void btnNewRpid_Click(object sender, System.EventArgs e)
		{
			newid_flag = 1;
			cur_rpid = Convert.ToUInt32(txtNewRpid.Text);
			rp_count = Convert.ToInt32(txtCount.Text);
			s2f33_info = new DshS2F33Send(eqid);
			set_flag = 1;
			cr_count = 0;
			cv_count = 0;
			cbOrderP.SelectedIndex = 0;

		}

		/// <summary>
		/// Like btnNewRpid but for existing RPIDs. It needs a cbId selection, and btnInitLink
		/// re-reads cbId for each report anyway.
		/// </summary>
		private void btnInit_Click(object sender, System.EventArgs e)
		{
			newid_flag = 0;
			rp_count = Convert.ToInt32(txtCount.Text);
			s2f33_info = new DshS2F33Send(eqid);
			set_flag = 1;
			cr_count = 0;
			cv_count = 0;
			cbOrderP.SelectedIndex = 0;
			cur_rpid = id_list[cbId.SelectedIndex];
		}

		private void btnInitLink_Click(object sender, System.EventArgs e)
		{
			// Accepted in states 1, 2 and 3, so a second link init adds another report entry even
			// before the VIDs of the previous one are complete.
			if (set_flag == 0){
				OutLog(" !! do rpid list reset");
			}else{
				v_count = Convert.ToInt32(txtVidCount.Text);
				// += appends cur_rpid as the next report entry. Entries keep the order of these
				// calls, and add_vid refers to them by that position. Each report takes the RPID
				// selected in cbId; a new-RPID list keeps the typed one.
				if (newid_flag == 0) cur_rpid = id_list[cbId.SelectedIndex];
				s2f33_info.add_rpid(cur_rpid);
				set_flag = 2;
				cv_count = 0;
				cbOrderP.SelectedIndex = cr_count;
				lstVid.Items.Clear();
				// A VID count of zero skips btnAddVid and makes the list ready to send at once.
				if (v_count == 0)	set_flag = 3;
			}
		}

		private void btnAddVid_Click(object sender, System.EventArgs e)
		{
			if (set_flag != 2){
				OutLog("  !! do Link init");
			}else{
				uint v = vid_list[cbVid.SelectedIndex];
				// The order chosen in cbOrderP selects which report entry receives the VID. Each
				// link init sets it to the report being filled.
				int o = cbOrderP.SelectedIndex;
				s2f33_info.add_vid(o, v);
				lstVid.Items.Add(cbVid.Text);
				//
				cv_count += 1;
				// Example: with rp_count 2 and v_count 1, the first add sets cr_count to 1 and the
				// state back to 1 for the next link init, and the second add reaches cr_count 2
				// and state 3.
				if (cv_count >= v_count){
					cr_count += 1;
					if (cr_count >= rp_count){
						set_flag = 3;
					}else{
						cv_count = 0;
						cbOrderP.SelectedIndex = 0;
						set_flag = 1;
					}
				}
			}
		}

		private void btnS2F33_Click(object sender, System.EventArgs e)
		{
			int ei;
			int pos = cbId.SelectedIndex;
			// The message is built only when the builder has reached state 3; otherwise the click
			// just logs.
			if (set_flag != 3){
				OutLog("  !! not set all yet");
			}else{
				if (formMain.fm.get_send_mode() == 0){
					ei = s2f33_info.send(ref drack,cback_s2f33,233);
					OutLog("  send_class.send_S2F33() ei = " + ei);
				}else{
					ei = s2f33_info.send_wait(ref drack);
					OutLog("  S2F33 send_wait() ei = " + ei);
					if (ei == 0){
						OutLog("    drack = " + drack);
					}
				}
				//
				if (ei == 0){
					DshReport obj = new DshReport(eqid,s2f33_info.list[0].rpid);
					for (int r=0;r<rp_count;r++){
						obj.rpid = s2f33_info.list[r].rpid;
						int[] v_list = new int[s2f33_info.list[r].count];
						for (int i=0;i<s2f33_info.list[r].count;i++){
							v_list[i] = (int)s2f33_info.list[r].v_list[i];
						}
						ei = obj.set_rp_link(s2f33_info.list[r].count,v_list);
						OutLog(" report.set_rp_link() ei=" + ei);
					}
				}
				//
				setup_list();    //ＩＤリストを更新して再設定
				// An existing list reselects the previous position; a new list selects the last
				// entry of the refreshed table.
				if (newid_flag == 0){
					cbId.SelectedIndex = pos;
				}else{
					cbId.SelectedIndex = id_count - 1;
				}
				s2f33_info.Dispose();
			}
		}
		private static int callback_S2F33(int eqid,int end_status,ref int drack,uint upara)
		{
			DshLog.log("  ! send_class send_S2F33 Callback() end_status = " + end_status +"\n");
			DshLog.log("    upara = " + upara +"\n");
			if (end_status == 0){
				DshLog.log("    drack   = "  + drack);
			}
			return 0;
		}
		/// <summary>
		/// Rebuilds a definition of every known RPID with its current linked VIDs. Position id in
		/// add_vid matches the add_rpid order, and sending is always asynchronous.
		/// </summary>
		private void btnS2F33AllSend_Click(object sender, System.EventArgs e)
		{
			s2f33_info = new DshS2F33Send(eqid);
			//
			for (int id=0;id<id_count;id++){
				DshReport obj = new DshReport(eqid,id_list[id]);
				s2f33_info.add_rpid(id_list[id]);
				for (int v=0;v<obj.v_count;v++){
					s2f33_info.add_vid(id,obj.vid_list[v]);
				}
			}
			//
			int ei = s2f33_info.send(ref drack,cback_s2f33,233);
			OutLog("  send_class.send_S2F33() ei = " + ei);
		}

		private void btnS2F33AllDel_Click(object sender, System.EventArgs e)
		{
			s2f33_info = new DshS2F33Send(eqid);
			// Nothing is added to the fresh list, so the definition sent has no entries.
			int ei = s2f33_info.send_s2f33(ref drack,cback_s2f33,233);
			OutLog("  send_class.send_S2F33() ei = " + ei);
		}

		private void btnRefresh_Click(object sender, System.EventArgs e)
		{
			setup_list();
		}
		[System.Security.Permissions.PermissionSetAttribute(System.Security.Permissions.SecurityAction.Demand, Name="FullTrust")] 
		protected override void WndProc(ref System.Windows.Forms.Message m)
		{
			// When this message arrives, the grid window counts as closed: its button is
			// re-enabled and the reference is dropped, so post_closing no longer flags it.
			const int WM_DGV_CLOSED = 3009;

			switch (m.Msg){
				case WM_DGV_CLOSED:
					btnShowDgv.Enabled = true;
					f_dgv = null;
					break;
			}
			//
			base.WndProc(ref m);
		}
		private void btnShowDgv_Click(object sender, System.EventArgs e)
		{
			this.f_dgv = new formDgv();
			f_dgv.f_caller = this;
			f_dgv.set_XDGV(5);
			btnShowDgv.Enabled = false;
			f_dgv.Show();
		}
		private void post_closing()
		{
			// The grid window is flagged rather than closed here.
			if (this.f_dgv != null) this.f_dgv.close_flag = 1;
		}
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// cbOrderP holds 16 entries, so cr_count must stay below 16 when btnInitLink assigns it as
		/// the selected index.
		/// </summary>
		private void InitializeComponent()
		{
			this.label2 = new System.Windows.Forms.Label();
			this.getAllRpid = new System.Windows.Forms.Button();
			this.btnGetRpid = new System.Windows.Forms.Button();
			this.btnName = new System.Windows.Forms.Button();
			this.btnQuit = new System.Windows.Forms.Button();
			this.btnGetList = new System.Windows.Forms.Button();
			this.cbId = new System.Windows.Forms.ComboBox();
			this.label1 = new System.Windows.Forms.Label();
			this.cbOrder = new System.Windows.Forms.ComboBox();
			this.label3 = new System.Windows.Forms.Label();
			this.btnS6F19 = new System.Windows.Forms.Button();
			this.gbS2F33 = new System.Windows.Forms.GroupBox();
			this.btnNewRpid = new System.Windows.Forms.Button();
			this.label4 = new System.Windows.Forms.Label();
			this.txtNewRpid = new System.Windows.Forms.TextBox();
			this.btnS2F33AllDel = new System.Windows.Forms.Button();
			this.btnS2F33AllSend = new System.Windows.Forms.Button();
			this.cbOrderP = new System.Windows.Forms.ComboBox();
			this.lstVid = new System.Windows.Forms.ListBox();
			this.label13 = new System.Windows.Forms.Label();
			this.btnS2F33 = new System.Windows.Forms.Button();
			this.btnAddVid = new System.Windows.Forms.Button();
			this.cbVid = new System.Windows.Forms.ComboBox();
			this.label12 = new System.Windows.Forms.Label();
			this.label11 = new System.Windows.Forms.Label();
			this.txtVidCount = new System.Windows.Forms.TextBox();
			this.label10 = new System.Windows.Forms.Label();
			this.label9 = new System.Windows.Forms.Label();
			this.btnInitLink = new System.Windows.Forms.Button();
			this.label8 = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.txtCount = new System.Windows.Forms.TextBox();
			this.label6 = new System.Windows.Forms.Label();
			this.btnInit = new System.Windows.Forms.Button();
			this.label5 = new System.Windows.Forms.Label();
			this.btnGetContent = new System.Windows.Forms.Button();
			this.btnRefresh = new System.Windows.Forms.Button();
			this.btnShowDgv = new System.Windows.Forms.Button();
			this.gbS2F33.SuspendLayout();
			this.SuspendLayout();
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(134, 106);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(80, 16);
			this.label2.TabIndex = 63;
			this.label2.Text = "順位(0,1,2..)";
			// 
			// getAllRpid
			// 
			this.getAllRpid.Location = new System.Drawing.Point(16, 125);
			this.getAllRpid.Name = "getAllRpid";
			this.getAllRpid.Size = new System.Drawing.Size(104, 23);
			this.getAllRpid.TabIndex = 61;
			this.getAllRpid.Text = "全ﾘﾝｸVID取得";
			this.getAllRpid.Click += new System.EventHandler(this.getAllRpid_Click);
			// 
			// btnGetRpid
			// 
			this.btnGetRpid.Location = new System.Drawing.Point(16, 97);
			this.btnGetRpid.Name = "btnGetRpid";
			this.btnGetRpid.Size = new System.Drawing.Size(104, 23);
			this.btnGetRpid.TabIndex = 60;
			this.btnGetRpid.Text = "ﾘﾝｸVID取得";
			this.btnGetRpid.Click += new System.EventHandler(this.btnGetRpid_Click);
			// 
			// btnName
			// 
			this.btnName.Location = new System.Drawing.Point(16, 68);
			this.btnName.Name = "btnName";
			this.btnName.Size = new System.Drawing.Size(104, 23);
			this.btnName.TabIndex = 59;
			this.btnName.Text = "ﾚﾎﾟｰﾄ名取得";
			this.btnName.Click += new System.EventHandler(this.btnName_Click);
			// 
			// btnQuit
			// 
			this.btnQuit.Location = new System.Drawing.Point(296, 619);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(51, 23);
			this.btnQuit.TabIndex = 58;
			this.btnQuit.Text = "閉じる";
			this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
			// 
			// btnGetList
			// 
			this.btnGetList.Location = new System.Drawing.Point(16, 39);
			this.btnGetList.Name = "btnGetList";
			this.btnGetList.Size = new System.Drawing.Size(104, 23);
			this.btnGetList.TabIndex = 57;
			this.btnGetList.Text = "IDﾘｽﾄ表示";
			this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
			// 
			// cbId
			// 
			this.cbId.Location = new System.Drawing.Point(64, 7);
			this.cbId.Name = "cbId";
			this.cbId.Size = new System.Drawing.Size(168, 20);
			this.cbId.TabIndex = 56;
			this.cbId.Text = "comboBox1";
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 7);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(56, 16);
			this.label1.TabIndex = 55;
			this.label1.Text = "RPID選択";
			// 
			// cbOrder
			// 
			this.cbOrder.FormattingEnabled = true;
			this.cbOrder.Items.AddRange(new object[] {
														 " 0",
														 " 1",
														 " 2",
														 " 3",
														 " 4",
														 " 5",
														 " 6",
														 " 7",
														 " 8",
														 " 9",
														 " 10",
														 " 11",
														 " 12",
														 " 13",
														 " 14",
														 " 15"});
			this.cbOrder.Location = new System.Drawing.Point(136, 125);
			this.cbOrder.Name = "cbOrder";
			this.cbOrder.Size = new System.Drawing.Size(62, 20);
			this.cbOrder.TabIndex = 85;
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(239, 105);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(94, 18);
			this.label3.TabIndex = 87;
			this.label3.Text = "個別ﾚﾎﾟｰﾄ要求";
			// 
			// btnS6F19
			// 
			this.btnS6F19.Location = new System.Drawing.Point(229, 126);
			this.btnS6F19.Name = "btnS6F19";
			this.btnS6F19.Size = new System.Drawing.Size(104, 23);
			this.btnS6F19.TabIndex = 86;
			this.btnS6F19.Text = "S6F19送信";
			this.btnS6F19.Click += new System.EventHandler(this.btnS6F19_Click);
			// 
			// gbS2F33
			// 
			this.gbS2F33.Controls.Add(this.btnNewRpid);
			this.gbS2F33.Controls.Add(this.label4);
			this.gbS2F33.Controls.Add(this.txtNewRpid);
			this.gbS2F33.Controls.Add(this.btnS2F33AllDel);
			this.gbS2F33.Controls.Add(this.btnS2F33AllSend);
			this.gbS2F33.Controls.Add(this.cbOrderP);
			this.gbS2F33.Controls.Add(this.lstVid);
			this.gbS2F33.Controls.Add(this.label13);
			this.gbS2F33.Controls.Add(this.btnS2F33);
			this.gbS2F33.Controls.Add(this.btnAddVid);
			this.gbS2F33.Controls.Add(this.cbVid);
			this.gbS2F33.Controls.Add(this.label12);
			this.gbS2F33.Controls.Add(this.label11);
			this.gbS2F33.Controls.Add(this.txtVidCount);
			this.gbS2F33.Controls.Add(this.label10);
			this.gbS2F33.Controls.Add(this.label9);
			this.gbS2F33.Controls.Add(this.btnInitLink);
			this.gbS2F33.Controls.Add(this.label8);
			this.gbS2F33.Controls.Add(this.label7);
			this.gbS2F33.Controls.Add(this.txtCount);
			this.gbS2F33.Controls.Add(this.label6);
			this.gbS2F33.Controls.Add(this.btnInit);
			this.gbS2F33.Controls.Add(this.label5);
			this.gbS2F33.Location = new System.Drawing.Point(4, 155);
			this.gbS2F33.Name = "gbS2F33";
			this.gbS2F33.Size = new System.Drawing.Size(343, 458);
			this.gbS2F33.TabIndex = 88;
			this.gbS2F33.TabStop = false;
			this.gbS2F33.Text = "Define Report S2F33";
			// 
			// btnNewRpid
			// 
			this.btnNewRpid.Location = new System.Drawing.Point(18, 80);
			this.btnNewRpid.Name = "btnNewRpid";
			this.btnNewRpid.Size = new System.Drawing.Size(121, 23);
			this.btnNewRpid.TabIndex = 102;
			this.btnNewRpid.Text = "新規RPIDﾘｽﾄ初期化";
			this.btnNewRpid.Click += new System.EventHandler(this.btnNewRpid_Click);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(157, 83);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(61, 18);
			this.label4.TabIndex = 101;
			this.label4.Text = "新規RPID";
			// 
			// txtNewRpid
			// 
			this.txtNewRpid.Location = new System.Drawing.Point(224, 80);
			this.txtNewRpid.Name = "txtNewRpid";
			this.txtNewRpid.Size = new System.Drawing.Size(56, 19);
			this.txtNewRpid.TabIndex = 100;
			this.txtNewRpid.Text = "9990";
			// 
			// btnS2F33AllDel
			// 
			this.btnS2F33AllDel.Location = new System.Drawing.Point(18, 386);
			this.btnS2F33AllDel.Name = "btnS2F33AllDel";
			this.btnS2F33AllDel.Size = new System.Drawing.Size(121, 23);
			this.btnS2F33AllDel.TabIndex = 99;
			this.btnS2F33AllDel.Text = "S2F33全RPID削除";
			this.btnS2F33AllDel.Click += new System.EventHandler(this.btnS2F33AllDel_Click);
			// 
			// btnS2F33AllSend
			// 
			this.btnS2F33AllSend.Location = new System.Drawing.Point(18, 422);
			this.btnS2F33AllSend.Name = "btnS2F33AllSend";
			this.btnS2F33AllSend.Size = new System.Drawing.Size(121, 23);
			this.btnS2F33AllSend.TabIndex = 98;
			this.btnS2F33AllSend.Text = "S2F33全RPID送信";
			this.btnS2F33AllSend.Click += new System.EventHandler(this.btnS2F33AllSend_Click);
			// 
			// cbOrderP
			// 
			this.cbOrderP.FormattingEnabled = true;
			this.cbOrderP.Items.AddRange(new object[] {
														  "0",
														  "1",
														  "2",
														  "3",
														  "4",
														  "5",
														  "6",
														  "7",
														  "8",
														  "9",
														  "10",
														  "11",
														  "12",
														  "13",
														  "14",
														  "15"});
			this.cbOrderP.Location = new System.Drawing.Point(237, 193);
			this.cbOrderP.Name = "cbOrderP";
			this.cbOrderP.Size = new System.Drawing.Size(59, 20);
			this.cbOrderP.TabIndex = 97;
			// 
			// lstVid
			// 
			this.lstVid.FormattingEnabled = true;
			this.lstVid.ItemHeight = 12;
			this.lstVid.Location = new System.Drawing.Point(184, 300);
			this.lstVid.Name = "lstVid";
			this.lstVid.Size = new System.Drawing.Size(148, 136);
			this.lstVid.TabIndex = 96;
			// 
			// label13
			// 
			this.label13.Location = new System.Drawing.Point(10, 327);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(154, 41);
			this.label13.TabIndex = 95;
			this.label13.Text = "S2F33を正常に送信できた\r\n場合、内部のﾘﾝｸ情報を更新\r\nします。";
			// 
			// btnS2F33
			// 
			this.btnS2F33.Location = new System.Drawing.Point(20, 301);
			this.btnS2F33.Name = "btnS2F33";
			this.btnS2F33.Size = new System.Drawing.Size(104, 23);
			this.btnS2F33.TabIndex = 94;
			this.btnS2F33.Text = "S2F33送信";
			this.btnS2F33.Click += new System.EventHandler(this.btnS2F33_Click);
			// 
			// btnAddVid
			// 
			this.btnAddVid.Location = new System.Drawing.Point(20, 272);
			this.btnAddVid.Name = "btnAddVid";
			this.btnAddVid.Size = new System.Drawing.Size(104, 23);
			this.btnAddVid.TabIndex = 93;
			this.btnAddVid.Text = "VID追加登録";
			this.btnAddVid.Click += new System.EventHandler(this.btnAddVid_Click);
			// 
			// cbVid
			// 
			this.cbVid.Location = new System.Drawing.Point(178, 274);
			this.cbVid.Name = "cbVid";
			this.cbVid.Size = new System.Drawing.Size(159, 20);
			this.cbVid.TabIndex = 92;
			this.cbVid.Text = "comboBox1";
			// 
			// label12
			// 
			this.label12.Location = new System.Drawing.Point(130, 278);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(56, 16);
			this.label12.TabIndex = 91;
			this.label12.Text = "VID選択";
			// 
			// label11
			// 
			this.label11.Location = new System.Drawing.Point(18, 250);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(266, 18);
			this.label11.TabIndex = 90;
			this.label11.Text = "以下、RPIDにﾘﾝｸするVIDを順に設定してください。";
			// 
			// txtVidCount
			// 
			this.txtVidCount.Location = new System.Drawing.Point(237, 219);
			this.txtVidCount.Name = "txtVidCount";
			this.txtVidCount.Size = new System.Drawing.Size(56, 19);
			this.txtVidCount.TabIndex = 89;
			this.txtVidCount.Text = "1";
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(130, 222);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(98, 19);
			this.label10.TabIndex = 88;
			this.label10.Text = "ﾘﾝｸするVID数";
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(131, 197);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(115, 19);
			this.label9.TabIndex = 87;
			this.label9.Text = "ﾘｽﾄ内RPID順位(0～)";
			// 
			// btnInitLink
			// 
			this.btnInitLink.Location = new System.Drawing.Point(21, 194);
			this.btnInitLink.Name = "btnInitLink";
			this.btnInitLink.Size = new System.Drawing.Size(104, 23);
			this.btnInitLink.TabIndex = 85;
			this.btnInitLink.Text = "RPIDﾘﾝｸ初期化";
			this.btnInitLink.Click += new System.EventHandler(this.btnInitLink_Click);
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(18, 167);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(266, 18);
			this.label8.TabIndex = 84;
			this.label8.Text = "RPID設定順位(0,1...)とVD数を設定し実行しｊます。";
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(18, 149);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(246, 18);
			this.label7.TabIndex = 83;
			this.label7.Text = "画面左上のRPIDを選択してください。そして、";
			// 
			// txtCount
			// 
			this.txtCount.Location = new System.Drawing.Point(117, 45);
			this.txtCount.Name = "txtCount";
			this.txtCount.Size = new System.Drawing.Size(56, 19);
			this.txtCount.TabIndex = 82;
			this.txtCount.Text = "1";
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(24, 48);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(87, 16);
			this.label6.TabIndex = 81;
			this.label6.Text = "設定するRPID数";
			// 
			// btnInit
			// 
			this.btnInit.Location = new System.Drawing.Point(18, 110);
			this.btnInit.Name = "btnInit";
			this.btnInit.Size = new System.Drawing.Size(121, 23);
			this.btnInit.TabIndex = 80;
			this.btnInit.Text = "既存RPIDﾘｽﾄ初期化";
			this.btnInit.Click += new System.EventHandler(this.btnInit_Click);
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(18, 25);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(266, 18);
			this.label5.TabIndex = 79;
			this.label5.Text = "S2F33で送信したいRPID数を設定し実行ます。";
			// 
			// btnGetContent
			// 
			this.btnGetContent.Location = new System.Drawing.Point(232, 39);
			this.btnGetContent.Name = "btnGetContent";
			this.btnGetContent.Size = new System.Drawing.Size(104, 23);
			this.btnGetContent.TabIndex = 93;
			this.btnGetContent.Text = "RPｺﾝﾃﾝﾄ取得";
			this.btnGetContent.Click += new System.EventHandler(this.btnGetContent_Click);
			// 
			// btnRefresh
			// 
			this.btnRefresh.Location = new System.Drawing.Point(241, 7);
			this.btnRefresh.Name = "btnRefresh";
			this.btnRefresh.Size = new System.Drawing.Size(47, 23);
			this.btnRefresh.TabIndex = 94;
			this.btnRefresh.Text = "更新";
			this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
			// 
			// btnShowDgv
			// 
			this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(192)), ((System.Byte)(255)), ((System.Byte)(192)));
			this.btnShowDgv.Location = new System.Drawing.Point(124, 39);
			this.btnShowDgv.Name = "btnShowDgv";
			this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
			this.btnShowDgv.TabIndex = 107;
			this.btnShowDgv.Text = "情報一覧表";
			this.btnShowDgv.UseVisualStyleBackColor = false;
			this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);
			// 
			// formRP
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6, 12);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(348, 645);
			this.Controls.Add(this.btnShowDgv);
			this.Controls.Add(this.btnRefresh);
			this.Controls.Add(this.btnGetContent);
			this.Controls.Add(this.gbS2F33);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.btnS6F19);
			this.Controls.Add(this.cbOrder);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.getAllRpid);
			this.Controls.Add(this.btnGetRpid);
			this.Controls.Add(this.btnName);
			this.Controls.Add(this.btnQuit);
			this.Controls.Add(this.btnGetList);
			this.Controls.Add(this.cbId);
			this.Controls.Add(this.label1);
			this.Name = "formRP";
			this.Text = "formRP";
			this.Load += new System.EventHandler(this.formRP_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formRP_FormClosing);
			this.gbS2F33.ResumeLayout(false);
			this.gbS2F33.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
