/*
 * Provides a window for one piece of equipment (eqid) that edits limit-monitoring definitions per
 * VID and sends VID lists as S2F45 and S2F47 messages. On load it fills cbId from DshV's ID list
 * and builds three rows of LimitID, lower and upper text boxes. Selecting a VID loads its current
 * limits into those rows through refresh_val. The set, get and delete buttons act on that VID
 * through the shared obj_info. The Add and Reset buttons build vid_list up to index entries. The
 * send buttons use either the asynchronous send with a static callback or the blocking send_wait,
 * as formMain's send mode chooses.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using ObdeLia;
using static ObdeLia.PrilavelCallback;
using static ObdeLia.DshLib;

namespace PrinoRix
{
	public partial class formLIMIT : System.Windows.Forms.Form
	{
		/// <summary>
		/// Capacity of id_list and name_list; get_id_list is told to fill at most this many
		/// entries.
		/// </summary>
		const int MAX_ID = 512;
		/// <summary>
		/// Returned by get_id when no VID is selected; every button handler checks for it before
		/// touching obj_info.
		/// </summary>
		public const uint UNDEFID = uint.MaxValue;

		private uint id = 0;
		private uint[] id_list = new uint[MAX_ID];
		private string[] name_list = new string[MAX_ID];

		/// <summary>
		/// Number of limit rows built by init_limit_control and the largest count set_limit_info
		/// accepts, even though cbCount offers 0 to 10.
		/// </summary>
		const int MAX_LMTID = 3;
		private TextBox[] txtIdList = new TextBox[MAX_LMTID];
		private TextBox[] txtLowList = new TextBox[MAX_LMTID];
		private TextBox[] txtUppList = new TextBox[MAX_LMTID];
		const int W_TEXT_LMT = 40;
		const int H_TEXT_LMT = 19;
		const int W_TEXT2_LMT = 64;
		/// <summary>
		/// Row layout in grpSet: X positions of the LimitID, lower and upper columns, first row at
		/// Y 54, and each next row 24 pixels lower (19 + 5).
		/// </summary>
		const int LX_ID = 25;
		const int LX_LOW = 89;
		const int LX_UPP = 177;
		const int LY_ID = 54;
		const int DY_TEXT_LMT = H_TEXT_LMT + 5;

		internal System.Windows.Forms.Button btnQuit;
		internal System.Windows.Forms.Button btnDeVLimit;
		internal System.Windows.Forms.Button btnGetVLimt;
		internal System.Windows.Forms.Button btnSetVLimit;
		internal System.Windows.Forms.ComboBox cbId;
		internal System.Windows.Forms.Label label1;
		private System.Windows.Forms.GroupBox grpSet;
		internal System.Windows.Forms.Label label5;
		internal System.Windows.Forms.Label label4;
		internal System.Windows.Forms.Label label3;
		internal System.Windows.Forms.Label label2;
		/// <summary>
		/// Equipment number; it must be set before the form loads, because Load builds obj_info and
		/// vid_info with it.
		/// </summary>
		public int eqid;
		private formMain fm;
		/// <summary>
		/// Number of valid entries in id_list and name_list, and also the number of items in cbId,
		/// so cbId.SelectedIndex indexes id_list directly.
		/// </summary>
		private int id_count;

		/// <summary>
		/// Shared by get_id, set_limit_info, refresh_val and the set, get and delete handlers;
		/// get_id must run first so the selected VID is set on it.
		/// </summary>
		private DshLimit obj_info;
		private DshV vid_info;

		/// <summary>
		/// A static field keeps this delegate referenced for as long as the class is loaded,
		/// independent of which form instance enabled monitoring.
		/// </summary>
		private static PrilavelLimitEventHandle limit_event = new PrilavelLimitEventHandle(limit_event_handler);

		private GroupBox gbS2Fx;
		internal Label label8;
		internal Button btnS2F47;
		internal Label label9;
		private ListBox lstId;
		internal Button btnS2F45;
		internal Button btnAdd;
		internal Label label10;
		internal Button btnReset;
		internal ComboBox cbCount;

		/// <summary>
		/// Per instance, so each formLIMIT (one per eqid) keeps its own VID list and count, matching
		/// its lstId.
		/// </summary>
		private uint[] vid_list = new uint[256];
		/// <summary>
		/// Count of used slots in vid_list; it is also the next free slot. Reset sets it back to
		/// zero.
		/// </summary>
		private int index;

		/// <summary>
		/// Kept static because the library calls it back after send() has returned.
		/// </summary>
		private static callback_s2f45 cback_s2f45 = new callback_s2f45(callback_S2F45);

		private PrilavelLimitRspList rsp_list;
		private PrilavelLimitList list;

		private static callback_s2f47 cback_s2f47 = new callback_s2f47(callback_S2F47);
		private DshS2F48LimitRspList rsp_s2f48_list;
		internal Button btnDisable;
		internal Button btnEnable;

		private System.ComponentModel.IContainer components = null;

		public formLIMIT()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
		}
		// イベントハンドラの定義
		// formLIMITのLoadイベントハンドラ
		private void formLIMIT_Load(object sender, System.EventArgs e)
		{
			fm = formMain.fm;
			this.Top = 0;
			// Places the window at the top of the screen, just to the right of the main form.
			this.Left = fm.Left + fm.Width;

			// 装置に対応するメッセージ定義情報出力クラスを作成
			if (fm.ck_equip())
			{
				gbS2Fx.Enabled = false;
			}

			obj_info = new DshLimit(eqid);
			vid_info = new DshV(eqid);
			// The rows must exist before cbId gets a selection, because the selection change runs
			// refresh_val, which writes the text boxes.
			id_count = vid_info.get_id_list(id_list, name_list, MAX_ID);
			init_limit_control();

			cbId.Items.Clear();
			if (id_count > 0)
			{
				for (int i = 0; i < id_count; i++)
				{
					cbId.Items.Add(name_list[i]);
				}
				// Setting SelectedIndex raises cbId_SelectedIndexChanged, so the first VID's
				// limits are loaded at once.
				cbId.SelectedIndex = 0;
			}

			// Matches the Enable and Disable buttons to the library's current monitor state for
			// this eqid, which can outlive a closed form.
			if (DshLimit.get_event_monitor_state(eqid))
			{
				btnEnable.Enabled = false;
				btnDisable.Enabled = true;
			}
			else
			{
				btnEnable.Enabled = true;
				btnDisable.Enabled = false;
			}

			OutLog("");
		}
		// formLIMITのFormClosingイベントハンドラ
		private void formLIMIT_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// 自身のリファレンスをnullにする
			formid.fLIMIT[eqid] = null;
			// Re-enables the main form's Limit button once this form's slot in formid.fLIMIT has
			// been cleared.
			fm.btnLimit.Enabled = true;

		}
		// 終了ボタンを押した	
		private void btnQuit_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		// ログ出力
		private void OutLog(string str)
		{
			DshLog.log(str + "\n");
		}

		// 選択したIDデータを取得
		private uint get_id()
		{
			if (cbId.SelectedIndex < 0) return UNDEFID;
			// Besides returning the ID, this stores it in the id field and in obj_info; the get
			// and delete handlers then read the field.
			id = id_list[cbId.SelectedIndex];
			obj_info.set_id(id);
			OutLog("** vid = " + id + " " + name_list[cbId.SelectedIndex]);
			return id;
		}

		private void disp_info()
		{

			disp_limit_info.disp_DshLimit(ref obj_info);
			OutLog("");
		}

		// フォームに設定した値を取得
		private int set_limit_info()
		{
			int ei = 0;
			int i;
			int cnt;
			int id;
			IntPtr ptr_upper;
			IntPtr ptr_lower;
			int format;

			// For example, "2" reads rows 0 and 1. A count of 0, or one above 3, returns -1 before
			// obj_info is cleared.
			cnt = Convert.ToInt32(cbCount.Text, 10);
			if (cnt <= 0 || cnt > MAX_LMTID) return -1;

			obj_info.clear();
			// Each text is converted to unmanaged data in the VID's own format. Both buffers are
			// freed right after add_limitid on every pass.
			format = obj_info.format;

			for (i = 0; i < cnt; i++)
			{
				// LimitIDテキストボックス内の文字列を取得
				id = Convert.ToInt32(txtIdList[i].Text, 10);
				ptr_upper = StringToFormatData(txtUppList[i].Text, format);
				ptr_lower = StringToFormatData(txtLowList[i].Text, format);

				obj_info.add_limitid(id, ptr_upper, ptr_lower);
				Marshal.FreeCoTaskMem(ptr_upper);
				Marshal.FreeCoTaskMem(ptr_lower);
			}
			return ei;
		}

		private void btnSetVLimit_Click(object sender, System.EventArgs e)
		{
			// VIDコンボボックスで選択された文字列を取得
			if (get_id() == UNDEFID) return;

			// On -1 nothing is sent to obj_info.set, so the library keeps its previous definition.
			if (set_limit_info() < 0)
			{
				OutLog("  !! set error");
			}
			else
			{
				int ei = obj_info.set();
				OutLog(" obj_info.set() ei = " + ei);
				// After a successful set, the limits now held by obj_info are shown.
				if (ei == 0) disp_info();
			}
		}
		/// <summary>
		/// Runs while monitoring is enabled. It logs to the main form because it is static and has
		/// no form instance.
		/// </summary>
		private static void limit_event_handler(int eqid, uint vid, IntPtr value, int direction)
		{
			DshV obj = new DshV(eqid, vid);

			// The value arrives as a pointer and is read as an ANSI string.
			string val = Marshal.PtrToStringAnsi(value);

			formMain.fm.OutLog("!!!!! Limit Event received vid=" + obj.name + "(" + vid + ")");
			formMain.fm.OutLog("      value=" + val + " direction=" + direction);
		}

		private void btnGetVLimt_Click(object sender, System.EventArgs e)
		{
			if (get_id() == UNDEFID) return;
			int ei = obj_info.get(id);
			OutLog("  ojb_info.get() ei = " + ei);
			if (ei == 0) disp_info();
		}

		private void btnDeVLimit_Click(object sender, System.EventArgs e)
		{
			if (get_id() == UNDEFID) return;
			// The deletion message is logged whatever ei is.
			int ei = obj_info.delete(id);
			OutLog("  obj_info.delete() ei = " + ei);
			OutLog("    vid = " + cbId.Text + " limit data deleted");
			OutLog("");
		}
		
		// VIDリスト リセットを押した	
		private void btnReset_Click(object sender, System.EventArgs e)
		{
			index = 0;
			lstId.Items.Clear();
		}

		// VIDリスト 追加を押した	
		private void btnAdd_Click(object sender, System.EventArgs e)
		{
			uint get_vid;

			// Limits vid_list to 256 entries; further adds are logged and ignored. The same VID
			// can be added more than once.
			if (index >= 256)
			{
				OutLog("  ! vid list overflow");
				return;
			}
			if (cbId.SelectedIndex < 0) return;
			get_vid = id_list[cbId.SelectedIndex];
			vid_list[index] = get_vid;

			// lstId shows names while vid_list holds the matching IDs at the same positions.
			lstId.Items.Add(cbId.Text);

			index++;
		}

		// S2F45 送信コールバック関数
		private static int callback_S2F45(
			int eqid,
			int end_status,
			ref PrilavelLimitRspList rspinfo,
			uint upara)
		{
			DshLog.log("  ! send_class send_S2F45 Callback() end_status = " + end_status + "\n");
			DshLog.log("    upara = " + upara + "\n");

			// 正常終了なら
			if (end_status == 0)
			{
				//  S2F46（アウトストリーム）の受信内容を表示
				disp_limit_info.disp_DshLimitRspList(eqid, ref rspinfo);
			}
			// In asynchronous mode the response list is released here, after it is displayed; the
			// click handler never disposes rsp_list.
			rspinfo.Dispose();

			return 0;
		}

		// VIDリストの各VIDのリミット情報を S2F45 で送信
		private void btnS2F45_Click(object sender, System.EventArgs e)
		{
			// Builds one limit entry per VID in vid_list[0..index), using each VID's current
			// definition. With index 0 an empty list is sent.
			list = new PrilavelLimitList();
			for (int i = 0; i < index; i++)
			{
				DshLimit limit = new DshLimit(eqid, vid_list[i]);
				list.add_limit(ref limit);
				limit.Dispose();
			}
			disp_limit_info.disp_DshLimitList(ref list);

			rsp_list = new PrilavelLimitRspList();
			PrilavelS2F45Send sobj = new PrilavelS2F45Send(eqid);
			sobj.set_list(ref list);

			int ei;
			// Mode 0 returns at once and the reply is handled in callback_S2F45. Any other mode
			// blocks until the reply arrives, then shows it here.
			if (fm.get_send_mode() == 0)
			{
				ei = sobj.send(ref rsp_list, cback_s2f45, 245);
				OutLog("  send_class.send_S2f45() ei = " + ei);
			}
			else
			{
				ei = sobj.send_wait(ref rsp_list);
				OutLog("  S2F45 send_wait() ei = " + ei);
				if (ei == 0)
				{
					disp_limit_info.disp_DshLimitRspList(eqid, ref rsp_list);
				}
			}
			sobj.Dispose();
			// The request objects are disposed once send or send_wait returns, in both modes.
			list.Dispose();
		}

		private void btnS2F47_Click(object sender, System.EventArgs e)
		{
			// S2F47 carries only VIDs, taken from the same vid_list as S2F45.
			rsp_s2f48_list = new DshS2F48LimitRspList();
			PrilavelS2F47Send sobj = new PrilavelS2F47Send(eqid);

			int i;
			for (i = 0; i < index; i++)
			{
				sobj.add_vid(vid_list[i]);
			}

			int ei;
			if (fm.get_send_mode() == 0) // シングル
			{
				ei = sobj.send(ref rsp_s2f48_list, cback_s2f47, 247);
				OutLog("  send_class.send_S2f47() ei = " + ei);
			}
			else // マルチ
			{
				ei = sobj.send_wait(ref rsp_s2f48_list);
				OutLog("  S2F47 send_wait() ei = " + ei);
				if (ei == 0)
				{
					disp_limit_info.disp_DshS2F48LimitRspList(eqid, ref rsp_s2f48_list);
				}
			}
			sobj.Dispose();
		}

		// callback_S2F47関数
		// S2F47 送信コールバック関数
		private static int callback_S2F47(
			int eqid,
			int end_status,
			ref DshS2F48LimitRspList rspinfo,
			uint upara)
		{
			DshLog.log("  ! send_class send_S2F47 Callback() end_status = " + end_status + "\n");
			DshLog.log("    upara = " + upara + "\n");

			// 正常終了なら
			if (end_status == 0)
			{
				//  S2F48（アウトストリーム）の受信内容を表示
				disp_limit_info.disp_DshS2F48LimitRspList(eqid, ref rspinfo);
			}
			// As with S2F45, the asynchronous response list is disposed here after it is shown.
			rspinfo.Dispose();
			return 0;
		}

		private void btnEnable_Click(object sender, System.EventArgs e)
		{
			// Passes the static delegate; the buttons are toggled so only the opposite action is
			// available.
			DshLimit.start_event_monitor(eqid, limit_event);
			btnEnable.Enabled = false;
			btnDisable.Enabled = true;
		}

		private void btnDisable_Click(object sender, System.EventArgs e)
		{
			DshLimit.stop_event_monitor(eqid);
			btnEnable.Enabled = true;
			btnDisable.Enabled = false;
		}

		#region 追加

		// 動的にLimitIDを指定できるコントロール配置
		private void init_limit_control()
		{
			// 初期表示位置
			Point point = new Point();

			// 3つのLimitID表示
			for (int i = 0; i < MAX_LMTID; i++)
			{
				// LimitIDテキストボックス配置
				txtIdList[i] = new TextBox();
				txtIdList[i].Name = "txtId" + (i + 1);
				txtIdList[i].Width = W_TEXT_LMT;
				txtIdList[i].Height = H_TEXT_LMT;
				txtIdList[i].TextAlign = HorizontalAlignment.Center;
				point.X = LX_ID;
				// Row i sits at Y 54 + i*24: 54, 78 and 102 for the three rows.
				point.Y = LY_ID + i * DY_TEXT_LMT;
				txtIdList[i].Location = point;
				grpSet.Controls.Add(txtIdList[i]);

				// 下限データテキストボックス
				txtLowList[i] = new TextBox();
				txtLowList[i].Name = "txtLow" + (i + 1);
				txtLowList[i].Width = W_TEXT2_LMT;
				txtLowList[i].Height = H_TEXT_LMT;
				txtLowList[i].TextAlign = HorizontalAlignment.Center;
				point.X = LX_LOW;
				point.Y = LY_ID + i * DY_TEXT_LMT;
				txtLowList[i].Location = point;
				grpSet.Controls.Add(txtLowList[i]);

				// 上限データテキストボックス配置
				txtUppList[i] = new TextBox();
				txtUppList[i].Name = "txtUpp" + (i + 1);
				txtUppList[i].Width = W_TEXT_LMT;
				txtUppList[i].Height = H_TEXT_LMT;
				txtUppList[i].TextAlign = HorizontalAlignment.Center;
				point.X = LX_UPP;
				point.Y = LY_ID + i * DY_TEXT_LMT;
				txtUppList[i].Location = point;
				grpSet.Controls.Add(txtUppList[i]);
			}
		}
		private void cbId_SelectedIndexChanged(object sender, EventArgs e)
		{
			refresh_val();
		}

		// コンボボックス選択時のリミット設定画面更新処理
		private void refresh_val()
		{
			// 設定件数リセット
			cbCount.SelectedIndex = 0;

			// get_id also sets the id field and obj_info's VID. If nothing is selected, the rows
			// keep their old text.
			uint id = get_id();
			if (id == UNDEFID) return;

			//  VID番号より、リミット監視情報を取得
			obj_info.get(id);

			// リミットID数を取得
			int count = obj_info.count;
			// The count reported by obj_info selects the matching cbCount item, because item n is
			// the text "n".
			cbCount.SelectedIndex = count;
									 // リミットID Upper Lowerのテキストボックスをクリアする
			clear_limit_text();

			// リミットIDの表示
			int format = obj_info.format;
			// At most three rows are filled even if more limits are defined.
			for (int i = 0; i < Math.Min(count, MAX_LMTID); i++)// 取得したリミットID数分表示
			{
				txtIdList[i].Text = obj_info.id_list[i].ToString();
				// Upper and lower values are formatted back to text in the VID's format, the
				// reverse of StringToFormatData in set_limit_info.
				txtUppList[i].Text = DshPtrToFmtDataString(obj_info.upper_db[i], format, 1);
				txtLowList[i].Text = DshPtrToFmtDataString(obj_info.lower_db[i], format, 1);
			}
		}

		// Limit定義（リミットID、上限値、下限値）テキストボックスのクリア
		private void clear_limit_text()
		{
			// Clears all three rows, so rows beyond the new count do not keep values from the
			// previous VID.
			for (int i = 0; i < 3; i++)
			{
				txtIdList[i].Text = "";
				txtLowList[i].Text = "";
				txtUppList[i].Text = "";
			}
		}
		#endregion 追加


		#region Windows フォーム デザイナで生成されたコード 
		/// <summary>
		/// 使用されているリソースに後処理を実行します。
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Designer components are disposed only on an explicit Dispose. Controls created in
			// init_limit_control belong to grpSet and are released with the form's controls.
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		#region Windows フォーム デザイナで生成されたコード

		/// <summary>
		/// フォーム コンポーネントを再生成します。
		/// このメソッドの内容は、
		/// コード エディタを使用して変更しないでください。
		/// </summary>
		private void InitializeComponent()
		{
			this.btnQuit = new System.Windows.Forms.Button();
			this.btnDeVLimit = new System.Windows.Forms.Button();
			this.btnGetVLimt = new System.Windows.Forms.Button();
			this.btnSetVLimit = new System.Windows.Forms.Button();
			this.cbId = new System.Windows.Forms.ComboBox();
			this.label1 = new System.Windows.Forms.Label();
			this.grpSet = new System.Windows.Forms.GroupBox();
			this.cbCount = new System.Windows.Forms.ComboBox();
			this.label5 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.gbS2Fx = new System.Windows.Forms.GroupBox();
			this.label8 = new System.Windows.Forms.Label();
			this.btnS2F47 = new System.Windows.Forms.Button();
			this.label9 = new System.Windows.Forms.Label();
			this.lstId = new System.Windows.Forms.ListBox();
			this.btnS2F45 = new System.Windows.Forms.Button();
			this.btnAdd = new System.Windows.Forms.Button();
			this.label10 = new System.Windows.Forms.Label();
			this.btnReset = new System.Windows.Forms.Button();
			this.btnDisable = new System.Windows.Forms.Button();
			this.btnEnable = new System.Windows.Forms.Button();
			this.grpSet.SuspendLayout();
			this.gbS2Fx.SuspendLayout();
			this.SuspendLayout();
			// 
			// btnQuit
			// 
			this.btnQuit.Location = new System.Drawing.Point(209, 495);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(64, 23);
			this.btnQuit.TabIndex = 101;
			this.btnQuit.Text = "閉じる";
			this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
			// 
			// btnDeVLimit
			// 
			this.btnDeVLimit.Location = new System.Drawing.Point(185, 173);
			this.btnDeVLimit.Name = "btnDeVLimit";
			this.btnDeVLimit.Size = new System.Drawing.Size(90, 23);
			this.btnDeVLimit.TabIndex = 95;
			this.btnDeVLimit.Text = "ﾘﾐｯﾄ情報削除";
			this.btnDeVLimit.Click += new System.EventHandler(this.btnDeVLimit_Click);
			// 
			// btnGetVLimt
			// 
			this.btnGetVLimt.Location = new System.Drawing.Point(96, 173);
			this.btnGetVLimt.Name = "btnGetVLimt";
			this.btnGetVLimt.Size = new System.Drawing.Size(86, 23);
			this.btnGetVLimt.TabIndex = 94;
			this.btnGetVLimt.Text = "ﾘﾐｯﾄ情報取得";
			this.btnGetVLimt.Click += new System.EventHandler(this.btnGetVLimt_Click);
			// 
			// btnSetVLimit
			// 
			this.btnSetVLimit.Location = new System.Drawing.Point(5, 173);
			this.btnSetVLimit.Name = "btnSetVLimit";
			this.btnSetVLimit.Size = new System.Drawing.Size(87, 23);
			this.btnSetVLimit.TabIndex = 93;
			this.btnSetVLimit.Text = "ﾘﾐｯﾄ情報設定";
			this.btnSetVLimit.Click += new System.EventHandler(this.btnSetVLimit_Click);
			// 
			// cbId
			// 
			this.cbId.Location = new System.Drawing.Point(64, 7);
			this.cbId.Name = "cbId";
			this.cbId.Size = new System.Drawing.Size(168, 20);
			this.cbId.TabIndex = 78;
			this.cbId.Text = "comboBox1";
			this.cbId.SelectedIndexChanged += new System.EventHandler(this.cbId_SelectedIndexChanged);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 7);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(48, 16);
			this.label1.TabIndex = 77;
			this.label1.Text = "VID選択";
			// 
			// grpSet
			// 
			this.grpSet.Controls.Add(this.cbCount);
			this.grpSet.Controls.Add(this.label5);
			this.grpSet.Controls.Add(this.label4);
			this.grpSet.Controls.Add(this.label3);
			this.grpSet.Controls.Add(this.label2);
			this.grpSet.Location = new System.Drawing.Point(10, 33);
			this.grpSet.Name = "grpSet";
			this.grpSet.Size = new System.Drawing.Size(263, 134);
			this.grpSet.TabIndex = 104;
			this.grpSet.TabStop = false;
			this.grpSet.Text = "設定";
			// 
			// cbCount
			// 
			this.cbCount.Items.AddRange(new object[] {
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
            "10"});
			this.cbCount.Location = new System.Drawing.Point(84, 15);
			this.cbCount.Name = "cbCount";
			this.cbCount.Size = new System.Drawing.Size(51, 20);
			this.cbCount.TabIndex = 107;
			this.cbCount.Text = "comboBox1";
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(177, 38);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(56, 16);
			this.label5.TabIndex = 97;
			this.label5.Text = "Upperdb";
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(89, 38);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(56, 16);
			this.label4.TabIndex = 96;
			this.label4.Text = "Lowerdb";
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(25, 38);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(56, 16);
			this.label3.TabIndex = 95;
			this.label3.Text = "LimitID";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(27, 18);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(56, 23);
			this.label2.TabIndex = 94;
			this.label2.Text = "設定ID数";
			// 
			// gbS2Fx
			// 
			this.gbS2Fx.Controls.Add(this.label8);
			this.gbS2Fx.Controls.Add(this.btnS2F47);
			this.gbS2Fx.Controls.Add(this.label9);
			this.gbS2Fx.Controls.Add(this.lstId);
			this.gbS2Fx.Controls.Add(this.btnS2F45);
			this.gbS2Fx.Controls.Add(this.btnAdd);
			this.gbS2Fx.Controls.Add(this.label10);
			this.gbS2Fx.Controls.Add(this.btnReset);
			this.gbS2Fx.Location = new System.Drawing.Point(10, 253);
			this.gbS2Fx.Name = "gbS2Fx";
			this.gbS2Fx.Size = new System.Drawing.Size(263, 236);
			this.gbS2Fx.TabIndex = 105;
			this.gbS2Fx.TabStop = false;
			this.gbS2Fx.Text = "Limit情報ｱｸｾｽVIDﾘｽﾄ";
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(177, 21);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(59, 14);
			this.label8.TabIndex = 99;
			this.label8.Text = "IDﾘｽﾄ";
			// 
			// btnS2F47
			// 
			this.btnS2F47.Location = new System.Drawing.Point(8, 158);
			this.btnS2F47.Name = "btnS2F47";
			this.btnS2F47.Size = new System.Drawing.Size(104, 23);
			this.btnS2F47.TabIndex = 98;
			this.btnS2F47.Text = "S2F47送信";
			this.btnS2F47.Click += new System.EventHandler(this.btnS2F47_Click);
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(19, 139);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(68, 16);
			this.label9.TabIndex = 97;
			this.label9.Text = "一覧要求";
			// 
			// lstId
			// 
			this.lstId.FormattingEnabled = true;
			this.lstId.ItemHeight = 12;
			this.lstId.Location = new System.Drawing.Point(132, 38);
			this.lstId.Name = "lstId";
			this.lstId.Size = new System.Drawing.Size(120, 184);
			this.lstId.TabIndex = 96;
			// 
			// btnS2F45
			// 
			this.btnS2F45.Location = new System.Drawing.Point(8, 100);
			this.btnS2F45.Name = "btnS2F45";
			this.btnS2F45.Size = new System.Drawing.Size(104, 23);
			this.btnS2F45.TabIndex = 93;
			this.btnS2F45.Text = "S2F45送信";
			this.btnS2F45.Click += new System.EventHandler(this.btnS2F45_Click);
			// 
			// btnAdd
			// 
			this.btnAdd.Location = new System.Drawing.Point(8, 48);
			this.btnAdd.Name = "btnAdd";
			this.btnAdd.Size = new System.Drawing.Size(104, 23);
			this.btnAdd.TabIndex = 85;
			this.btnAdd.Text = "VIDﾘｽﾄ 追加";
			this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(21, 85);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(59, 18);
			this.label10.TabIndex = 83;
			this.label10.Text = "Limit定義";
			// 
			// btnReset
			// 
			this.btnReset.Location = new System.Drawing.Point(8, 19);
			this.btnReset.Name = "btnReset";
			this.btnReset.Size = new System.Drawing.Size(104, 23);
			this.btnReset.TabIndex = 80;
			this.btnReset.Text = "VIDﾘｽﾄ ﾘｾｯﾄ";
			this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
			// 
			// btnDisable
			// 
			this.btnDisable.Location = new System.Drawing.Point(143, 211);
			this.btnDisable.Name = "btnDisable";
			this.btnDisable.Size = new System.Drawing.Size(119, 23);
			this.btnDisable.TabIndex = 108;
			this.btnDisable.Text = "Disable LimitEvent";
			this.btnDisable.Click += new System.EventHandler(this.btnDisable_Click);
			// 
			// btnEnable
			// 
			this.btnEnable.Location = new System.Drawing.Point(18, 211);
			this.btnEnable.Name = "btnEnable";
			this.btnEnable.Size = new System.Drawing.Size(119, 23);
			this.btnEnable.TabIndex = 107;
			this.btnEnable.Text = "Enable LimitEvent";
			this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
			// 
			// formLIMIT
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(281, 519);
			this.Controls.Add(this.btnDisable);
			this.Controls.Add(this.btnEnable);
			this.Controls.Add(this.gbS2Fx);
			this.Controls.Add(this.grpSet);
			this.Controls.Add(this.btnQuit);
			this.Controls.Add(this.btnDeVLimit);
			this.Controls.Add(this.btnGetVLimt);
			this.Controls.Add(this.btnSetVLimit);
			this.Controls.Add(this.cbId);
			this.Controls.Add(this.label1);
			this.Name = "formLIMIT";
			this.Text = "formLIMIT";
			this.Load += new System.EventHandler(this.formLIMIT_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formLIMIT_FormClosing);
			this.grpSet.ResumeLayout(false);
			this.gbS2Fx.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#endregion
	}
}
