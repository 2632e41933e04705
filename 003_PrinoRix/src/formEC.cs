/*
 * Lets an operator inspect and edit one equipment's equipment constants through the DshEC class,
 * and send the S2F13, S2F15 and S2F29 messages for a chosen list of ECIDs. On load, the ECID and
 * name lists are read into parallel arrays that back the ID combo box. Most handlers first call
 * get_id, which rebinds the single ec_class to the selected ECID before its properties are read.
 * Sends run either in wait mode, returning the reply inline, or in callback mode, where static
 * callbacks log the reply and send WM_btn back so WndProc re-enables the send button. A timer can
 * repeat one chosen message, using the static go_flag so that only one send is outstanding at a
 * time.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;
using ObdeLia;

/// <summary> *Eng4Class DLL Sample Program </summary>
namespace PrinoRix
{
	/// <summary>
	/// Every instance shares the static send objects, callbacks, handles and flags below, while the
	/// ECID arrays, the ID list and ec_class belong to one instance.
	/// </summary>
	public class formEC : System.Windows.Forms.Form
	{
	#region declare
		/// <summary>
		/// Capacity of id_list, name_list and vid_list, also passed to get_id_list as the most
		/// entries it may write.
		/// </summary>
		private const int MAX_ID=512;
		/// <summary>
		/// All 32 bits set (4294967295); get_id returns it when there is no selection or the
		/// selected ID is not valid, and refresh_val tests for it.
		/// </summary>
		public const uint UNDEFID = 0xFFFFFFFF;		//ID=無効値

		/// <summary>
		/// Length of int4_list and the starting element count that btnSetArrayVal writes.
		/// </summary>
		private const int MAX_ARRAY_SIZE = 256;

		/// <summary>
		/// Parallel to name_list: combo box entry i shows name_list[i] and stands for id_list[i],
		/// so both arrays must keep the order in which get_id_list filled them.
		/// </summary>
		private uint[] id_list = new uint[MAX_ID];
		private string[] name_list = new string[MAX_ID];

		/// <summary>
		/// Window message number that the send callbacks use to ask WndProc to re-enable a send
		/// button; WParam carries one of the BTN_ codes and LParam the enable flag.
		/// </summary>
		private const int WM_btn = 3000;

		//******* メッセージ表示関係 *******
		private const int BTN_S2F13 = 0;
		/// <summary>
		/// BTN_ codes travel in WParam of WM_btn: 0 selects the S2F13 button, 1 S2F15 and 2 S2F29.
		/// </summary>
		private const int BTN_S2F15 = 1;
		private const int BTN_S2F29 = 2;

		/// <summary>
		/// Must be set before the form loads, because Load uses it as an index into h_this_eq (8
		/// slots, so 0 to 7) and to construct ec_class.
		/// </summary>
		public int eqid;
		/// <summary>
		/// Main form, taken from formMain.fm at load; it supplies the window position, the
		/// equipment-mode check, the send mode and the EC button that is re-enabled on close.
		/// </summary>
		private formMain fm;
		/// <summary>
		/// Static, so it holds the handle of the most recently loaded formEC; the S2F15 and S2F29
		/// callbacks post to this window whatever their eqid.
		/// </summary>
		private static IntPtr h_this;
		/// <summary>
		/// Static per-equipment handles; a zero entry makes callback_S2F13 skip posting for that
		/// eqid.
		/// </summary>
		private static IntPtr[] h_this_eq = new IntPtr[8];
		/// <summary>
		/// Number of entries that get_id_list reported at load, which is also the number of combo
		/// box items.
		/// </summary>
		private int id_count;
		/// <summary>
		/// Rebound to the selected ECID by get_id through set_id, so its valid, value, format and
		/// size properties describe that ECID until the next get_id call.
		/// </summary>
		private DshEC ec_class;
	#endregion

	#region controls
		internal System.Windows.Forms.Button btnGetAll;
		internal System.Windows.Forms.Button btnQuit;
		internal System.Windows.Forms.Button btnGetUnits;
		internal System.Windows.Forms.Button btnCheckVal;
		internal System.Windows.Forms.Button btnGetArraySize;
		internal System.Windows.Forms.Button btnGetMax;
		internal System.Windows.Forms.Button btnGetFormat;
		internal System.Windows.Forms.Button btnGetMin;
		internal System.Windows.Forms.Button btnGetName;
		internal System.Windows.Forms.Button btnGetNominal;
		internal System.Windows.Forms.Button btnGetVal;
		internal System.Windows.Forms.Button btnSetVal;
		internal System.Windows.Forms.Button btnGetList;
		internal System.Windows.Forms.TextBox txtVal;
		internal System.Windows.Forms.Label label2;
		internal System.Windows.Forms.ComboBox cbId;
		internal System.Windows.Forms.Label label1;
		private System.Windows.Forms.GroupBox gbS2Fx;
		internal System.Windows.Forms.Label label4;
		internal System.Windows.Forms.Button btnS2F29;
		internal System.Windows.Forms.Label label3;
		private System.Windows.Forms.ListBox lstId;
		internal System.Windows.Forms.Button btnS2F15;
		internal System.Windows.Forms.Button btnS2F13;
		internal System.Windows.Forms.Label label10;
		internal System.Windows.Forms.Button btnAdd;
		internal System.Windows.Forms.Label label7;
		internal System.Windows.Forms.Button btnReset;
		private System.Windows.Forms.Timer timer1;
		internal System.Windows.Forms.ComboBox cbSelMsg;
		internal System.Windows.Forms.TextBox txtCount;
		internal System.Windows.Forms.Button btnEnable;
		internal System.Windows.Forms.Button btnDisable;
		internal System.Windows.Forms.Button btnShowDgv;
		internal System.Windows.Forms.Button btnChangeSizeZero;
		internal System.Windows.Forms.Button btnChangeSize;
		internal System.Windows.Forms.Button btnSetArrayVal;
		internal System.Windows.Forms.Button btnGetArrayVal;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.TextBox txtListSize;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.TextBox txtVidCount;
		internal System.Windows.Forms.Button btnVidListSizeZero;
		internal System.Windows.Forms.Button btnSetListOne;
		internal System.Windows.Forms.Button btnSetListAll;
		internal System.Windows.Forms.Button btnVidListSize;
		/// <summary>
		/// Container that owns timer1, so disposing it in Dispose also stops and releases the
		/// timer.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
	#endregion

//**********************************
//    Form デストラクタ、デコンストラクタ
//**********************************
		public formEC()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
		}
		/// <summary>
		/// Empty finalizer; all real cleanup is done in Dispose.
		/// </summary>
		~formEC()
		{
		}

		/// <summary>
		/// When called from Dispose() rather than the finalizer, releases the designer components
		/// before the base form releases its window.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// components stays null if InitializeComponent never ran, hence the check.
			if( disposing && components != null ) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

//**********************************
//      メインメニュー
//**********************************
		//--------------------------------
		//		Form load
		//--------------------------------
		private void formEC_Load(object sender, System.EventArgs e)
		{
			// Must run before the position and mode checks below, which read fm.
			fm = formMain.fm;
			// Stored in static fields so the static callbacks can post WM_btn back to this form;
			// the S2F13 reply looks up the window for its eqid in h_this_eq.
			h_this = this.Handle;	// My HANDLE
			h_this_eq[eqid] = this.Handle;

			// Places this form at the top of the screen, directly to the right of the main form.
			this.Top = 0;
			this.Left = fm.Left + fm.Width;

			//---------- EQUIP モードではS2F29送信禁止にする。
			if( fm.ck_equip() ) {
				// Disabling the group box disables everything inside it: the S2F13, S2F15 and
				// S2F29 buttons, the ID list controls and the repeat-send controls.
				gbS2Fx.Enabled = false;
			}

			//---------- ECクラス定義
			ec_class = new DshEC(eqid);

			//----------- ECID リスト作成
			id_count = ec_class.get_id_list(id_list,name_list,MAX_ID);

			//----------- コンボボックス作成
			cbId.Items.Clear();
			// With an empty ID list, the combo box stays without a selection, so get_id returns
			// UNDEFID and refresh_val leaves txtVal unchanged.
			if( id_count > 0 ) {
				for(int i=0; i<id_count;i++ ) {
					cbId.Items.Add(name_list[i]);
				}
				// Setting the index raises SelectedIndexChanged, which already calls refresh_val
				// once before the explicit call below.
				cbId.SelectedIndex = 0;
			}

			// Index 0 makes the timer send S2F13 by default; the item order of cbSelMsg matches
			// the mode numbers in timer1_Tick.
			cbSelMsg.SelectedIndex = 0;

			//------------
			timer1.Enabled = false;

			//------------ 表示更新
			refresh_val();
		}

		//--------------------------------
		//		Form close
		//--------------------------------
		private void formEC_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{												// Form closing
			// Asks an open formDgv to close, through its close_flag.
			post_closing();
														// [EC] Equipment Constant
			formid.fEC[eqid] = null;
			// Clearing the slot stops a later S2F13 callback for this eqid from posting to a
			// window that is closing.
			h_this_eq[eqid] = IntPtr.Zero;
			// Lets the main form open a new EC window.
			fm.btnEc.Enabled = true;

			post_closing();
			class_form_info.reset_form_info(eqid,0);
		}

		//********** 閉じる
		private void btnQuit_Click(object sender, System.EventArgs e)
		{
			Close();
		}

//**********************************
//    OutLog
//**********************************
		private void OutLog(string str)
		{
			// Appends the newline that DshLog.log expects for each line.
			DshLog.log(str + "\n");
		}

//**********************************
//   ID コンボボックスから ecid取得
//   see [get_id]
//**********************************
		private uint get_id()
		{
			// A combo box with no selection gives -1 here, and UNDEFID is returned for it.
			if( cbId.SelectedIndex < 0 ) return(UNDEFID);
			// For example, selected index 2 yields id_list[2]; the combo box and id_list share
			// indexes because both were filled from the same loop.
			uint ecid = id_list[cbId.SelectedIndex];
			// Rebinds the shared ec_class, so every property read after this call refers to the
			// new ID.
			ec_class.set_id(ecid);		// *Eng4Class*
			if(!ec_class.valid){
				OutLog("!! ecid invalid");
				return(UNDEFID);
			}
			OutLog("** ecid = " + ecid + " "
				+ name_list[cbId.SelectedIndex]);
			return ecid;
		}

//**********************************
//   ECIDリスト取得
//**********************************
		private void btnGetList_Click(object sender, System.EventArgs e)
		{
			// Reloads the ID list from the library into the same arrays and logs each entry as
			// index, ID and name; the combo box is not rebuilt, so its indexes keep pointing into
			// the refreshed arrays.
			OutLog("----- ECID List -----");
			uint ecid = get_id();

			int idlistcount = ec_class.get_id_list(id_list,name_list,MAX_ID);
			for(int i=0;i<idlistcount;i++) {
				OutLog("   " + DshLib.LeftPad(i.ToString(),3) + ". = "
							+ DshLib.LeftPad(id_list[i].ToString(),5)
							+ " " +  name_list[i] + "\n" );
			}
		
		}

//********************************************************
//    ECID情報取得  すべて   
//********************************************************
		private void btnGetAll_Click(object sender, System.EventArgs e)
		{
			// disp_DshEC dumps all the information of the EC that get_id just bound; this handler
			// does not test valid first.
			uint ecid = get_id();		// get [ malker name ] -> ecid

			disp_v_info.disp_DshEC(ref ec_class);
		}

//********************************************************
//  名前取得
//********************************************************
		private void btnGetName_Click(object sender, System.EventArgs e)
		{
			uint ecid = get_id();		// get [ malker name ] -> ecid

			// Each getter below stops silently when get_id left ec_class invalid, after get_id has
			// already logged "!! ecid invalid".
			if( !ec_class.valid ) return;

			OutLog("    vname = " + ec_class.name);
		}

//**********************************
//    ECID 値設定
//**********************************
		private void btnSetVal_Click(object sender, System.EventArgs e)
		{
			uint ecid = get_id();		// get [ malker name ] -> ecid
			if( !ec_class.valid ) return;

			// The text in txtVal is converted into an unmanaged buffer in the EC's own format
			// before it is written.
			string sval = txtVal.Text;

			IntPtr ptr_str = DshLib.StringToFormatData(sval, ec_class.format);

			// A negative return from set_value means the write failed; any other value counts as
			// success.
			if( ec_class.set_value(ptr_str) < 0 ) OutLog("  !! set error");
			else OutLog("  set OK");
		
			// Freed only after set_value has returned, because set_value reads from this buffer.
			Marshal.FreeCoTaskMem(ptr_str);
		}

//**********************************
//   ECID 値取得
//**********************************
		private void btnGetVal_Click(object sender, System.EventArgs e)
		{
			uint ecid = get_id();		// get [ malker name ] -> ecid
			if( !ec_class.valid ) return;

			// Shows the value through the pointer-based view first; get_value_by_format below then
			// reads the same value again through the typed overloads.
			string str_val = DshLib.ptr_to_string(
								ec_class.value, ec_class.format);
			OutLog("    value   = " + str_val );

			//--- link  リスト情報があれば表示する
			if( ec_class.list_vcount > 0 ){
				OutLog("      - LIST items - v count = " + ec_class.list_vcount);
				disp_v_info.disp_linked_var(eqid,	// disp LIST member info.
					ec_class.list_vcount,
					ec_class.list_vid_list,
					0);
			}
			get_value_by_format();
			return;
		}

//**********************************
//   ECID 値取得 : フォーマットに合わせて、値取得
//   see [get_value_by_format]
//**********************************
		private void get_value_by_format()
		{
			// Keeps one local per SECS item type, so the typed get_value overload chosen below
			// writes into a variable of the matching width.
			string s="";
			Byte uc = 0;
			sbyte c =(sbyte) 0;
			UInt16 us = 0;
			Int16 ss = 0;
			UInt32 ui = 0;
			int i =0;
			UInt64 ul = 0;
			Int64 l =0;
			float f = 0;
			double d = 0;
			bool b = false;
			string f_str = "";
			string val = "";
			int ret = 0;

			OutLog("==== get_value() method ====");
			// L and I4 both read into the int i, and B and U1 both read into the byte uc; a format
			// not listed here leaves ret at 0, which is logged as "value not set".
			switch( ec_class.format ) {
				case IC.L:
					f_str = "L";
					ret = ec_class.get_value(ref i);
					val = i.ToString();
					break;
				case IC.B:
					f_str = "B";
					ret = ec_class.get_value(ref uc);
					val = uc.ToString();
					break;
				case IC.BOOLEAN:
					f_str = "BOOLEAN";
					ret = ec_class.get_value(ref b);
					val = b.ToString();
					break;
				case IC.A:
					f_str = "A";
					ret = ec_class.get_value(ref val);
					break;
				case IC.U1:
					f_str = "U1";
					ret = ec_class.get_value(ref uc);
					val = uc.ToString();
					break;
				case IC.I1:
					f_str = "I1";
					ret = ec_class.get_value(ref c);
					val = c.ToString();
					break;
				case IC.U2:
					f_str = "U2";
					ret = ec_class.get_value(ref us);
					val = us.ToString();
					break;
				case IC.I2:
					f_str = "I2";
					ret = ec_class.get_value(ref ss);
					val = ss.ToString();
					break;
				case IC.U4:
					f_str = "U4";
					ret = ec_class.get_value(ref ui);
					val = ui.ToString();
					break;
				case IC.I4:
					f_str = "I4";
					ret = ec_class.get_value(ref i);
					val = i.ToString();
					break;
				case IC.U8:
					f_str = "U8";
					ret = ec_class.get_value(ref ul);
					val = ul.ToString();
					break;
				case IC.I8:
					f_str = "I8";
					ret = ec_class.get_value(ref l);
					val = l.ToString();
					break;
				case IC.F4:
					f_str = "F4";
					ret = ec_class.get_value(ref f);
					val = f.ToString();
					break;
				case IC.F8:
					f_str = "F8";
					ret = ec_class.get_value(ref d);
					val = d.ToString();
					break;
			}
			
			// get_value returns a negative value for an ID or format error, 0 when no value is
			// set, and a positive value on success.
			if( ret < 0 ) {			// ID または format エラー
				OutLog(" !! ID or format error ");
			} else if( ret == 0 ) {			// 値が未設定
				OutLog(" >> value not set");
			} else {						// 正常終了
				// f_str is padded to 10 characters, so a U2 value of 123 logs as "    U2
				// value = 123".
				string str = "    "
					+ f_str.PadRight(10) + "value" + " = " + val;
				OutLog(str);
			}

			return;
		}

//**********************************
//    ECID ノミナル値取得
//**********************************
		private void btnGetNominal_Click(object sender, System.EventArgs e)
		{
			uint ecid = get_id();		// get [ malker name ] -> ecid
			ec_class.set_id(ecid);		// ** refresh info
			if( !ec_class.valid ) return;

			// Formats the nominal value with the EC's main size, while min and max below use their
			// own min_size and max_size.
			string str_val = DshLib.DshPtrToFmtDataString(
								ec_class.nominal,
								ec_class.format,
								ec_class.size);
			OutLog("    nominal = " + str_val );
		}

//********************************************************
//    最小値取得
//********************************************************
		private void btnGetMin_Click(object sender, System.EventArgs e)
		{
			uint ecid = get_id();		// get [ malker name ] -> ecid
			if( !ec_class.valid ) return;

			// The minimum has its own element count, min_size, which may differ from size.
			string str_val = DshLib.DshPtrToFmtDataString(
								ec_class.min_value,
								ec_class.format,
								ec_class.min_size);

			OutLog("    min     = " + str_val );
		}

//********************************************************
//  最大値取得
//********************************************************
		private void btnGetMax_Click(object sender, System.EventArgs e)
		{
			uint ecid = get_id();		// get [ malker name ] -> ecid
			if( !ec_class.valid ) return;

			string str_val = DshLib.DshPtrToFmtDataString(
								ec_class.max_value,
								ec_class.format,
								ec_class.max_size);

			OutLog("    max     = " + str_val );
		}

//********************************************************
//   フォーマット取得
//********************************************************
		private void btnGetFormat_Click(object sender, System.EventArgs e)
		{
			uint ecid = get_id();		// get [ malker name ] -> ecid
			ec_class.set_id(ecid);	// *Eng4Class*
			if( !ec_class.valid ) return;

			OutLog("    vname = " + ec_class.name);
			// get_ic_name turns the numeric format code into its item type name for the log.
			OutLog("    fmt   = " + HSMS.get_ic_name(ec_class.format));
		}

//********************************************************
//   配列サイズ取得
//********************************************************
		private void btnGetArraySize_Click(object sender, System.EventArgs e)
		{
			uint ecid = get_id();		// get [ malker name ] -> ecid
			if( !ec_class.valid ) return;

			OutLog("    size    = " + ec_class.size.ToString());
		}

//********************************************************
//   値のwithin有効値かチェック
//********************************************************
		private void btnCheckVal_Click(object sender, System.EventArgs e)
		{
			uint ecid = get_id();		// get [ malker name ] -> ecid
			if( !ec_class.valid ) return;

			string sval = txtVal.Text;	// 入力値
			// Same conversion as in btnSetVal; the buffer is freed once check_value has returned.
			IntPtr ptr_str=DshLib.StringToFormatData(sval,ec_class.format);			// 入力値をstring型からvariable型へ変換

			int ret = ec_class.check_value(ptr_str);

			// check_value returns 0 when the value lies within min and max, -2 when it is below
			// min, -3 when it is above max, and anything else is logged as an ID error.
			if( ret == 0 ) OutLog("        min >= val <= max");
			else if( ret == -2 ) OutLog("        min < val");
			else if( ret == -3 )OutLog("        val > max");
			else OutLog("  !! id error");

			Marshal.FreeCoTaskMem(ptr_str);
		}

//********************************************************
//   物理単位取得
//********************************************************
       private void btnGetUnits_Click(object sender, System.EventArgs e)
		{
			uint ecid = get_id();		// get [ malker name ] -> ecid
			if( !ec_class.valid ) return;

			OutLog("    units = " + ec_class.units);
		}

//**********************************
//    S2F13 S2F15 送信モード ID list
//**********************************
		//------------------------
		// リストリセット
		//------------------------
		private void btnReset_Click(object sender, System.EventArgs e)
		{
			// Only vid_count is reset; old entries in vid_list stay in place but are ignored,
			// because every sender loops only up to vid_count.
			lstId.Items.Clear();
			vid_count = 0;
		}

		//------------------------
		//  リストに 追加
		//------------------------
		private void btnAdd_Click(object sender, System.EventArgs e)
		{
			// Appends the selected ECID to the send list; the same ID can be added more than once
			// and is then sent more than once.
			if( cbId.SelectedIndex < 0 ) return;
			uint ecid = id_list[cbId.SelectedIndex];
			lstId.Items.Add(cbId.Text);
			vid_list[vid_count]=ecid;
			vid_count++;
		}

//**********************************
// S2F13  Send
//**********************************
		private int vid_count = 0;
		/// <summary>
		/// ECIDs used by all three message senders; only the first vid_count entries are
		/// meaningful.
		/// </summary>
		private uint[] vid_list = new uint[MAX_ID];
		/// <summary>
		/// Static reply holder for S2F13, replaced by a new list before each send.
		/// </summary>
		private static PrilavelV_ValueList rsp_info213 = new PrilavelV_ValueList();

		/// <summary>
		/// Static and shared by every instance, so eqid is assigned and the ID list cleared and
		/// rebuilt on each click.
		/// </summary>
		private static PrilavelS2F13Send send_class         = new PrilavelS2F13Send();
		/// <summary>
		/// A single static delegate instance serves as the callback for every callback-mode S2F13
		/// send.
		/// </summary>
		private static	PrilavelCallback.callback_s2f13   cback_s2f13 =
						new PrilavelCallback.callback_s2f13(callback_S2F13);

		private void btnS2F13_Click(object sender, System.EventArgs e)
		{
			// Disabled until the exchange ends: in wait mode after send_wait returns, in callback
			// mode when WM_btn arrives or at once if send fails.
			btnS2F13.Enabled=false;

			send_class.eqid = eqid;

			send_class.clear();			// S2F13 class instance 初期化
			for(int i=0;i<vid_count;i++) {
				send_class.add_vid(vid_list[i]);
			}

			rsp_info213 = new PrilavelV_ValueList();

			int ei;
			// get_send_mode returning 0 selects callback mode; any other value selects wait mode.
			if( fm.get_send_mode() == 0 ) {
				// ******** Call back モード ********
				ei = send_class.send(ref rsp_info213,cback_s2f13,(uint)213);

				// On a negative result the send is treated as failed: the button is re-enabled and
				// go_flag cleared here, so the timer can try again.
				if( ei < 0 ) {
					go_flag = 0;
					btnS2F13.Enabled=true;
				}
				OutLog("  send_class.send_S2F13() ei = " + ei);
			} else {
				// ******** Wait モード *******
				ei = send_class.send_wait(ref rsp_info213);
				OutLog("  S2F13 send_wait() ei = " + ei);
				// A reply list is shown only when send_wait returns 0.
				if( ei == 0 ) {
					disp_v_info.disp_DshV_ValueList(
						eqid,"----- EC value list -----",ref rsp_info213);
				}

				btnS2F13.Enabled=true;
				// Clearing go_flag lets the next timer tick start another send.
				go_flag = 0;
			}
		}

		// -------- S2F13 用 Callback 関数 -------
		private static int callback_S2F13(int eqid,		// eqid
			int end_status,									// end status 0:normal, -1:abort
			ref PrilavelV_ValueList rsp_info,			// response info. 
			UInt32 upara)									// user para REVERSE 213
		{													// [        EC         ]
			// Static, so it reaches the form only through static state; the eqid argument chooses
			// which window in h_this_eq gets WM_btn.
			DshLog.log("  ! send_class send_S2F13 Callback() end_status = "
				+ end_status + "\n");
			DshLog.log("    upara = " + upara + "\n");
			if( end_status == 0 ) {
				disp_v_info.disp_DshV_ValueList(
					eqid,"----- EC value list -----",ref rsp_info);
			}
			// The reply list is released whether the exchange ended normally or not.
			rsp_info.Dispose();

			// Clearing go_flag releases the timer to start the next send.
			go_flag = 0;
			// Passes the button id in WParam and 1 in LParam, so WndProc of this eqid's window
			// re-enables its S2F13 button on the UI thread.
			if( h_this_eq[eqid] != IntPtr.Zero ) dsh_lib.SendMessage(h_this_eq[eqid],WM_btn, BTN_S2F13, 1);

			return(0);
		}
//**********************************
// S2F15 Send
//**********************************
		private static int eac =0;
		/// <summary>
		/// A single static delegate instance serves as the callback for every callback-mode S2F15
		/// send.
		/// </summary>
		private static PrilavelCallback.callback_s2f15   cback_s2f15 =
					   new PrilavelCallback.callback_s2f15(callback_S2F15);

		private void btnS2F15_Click(object sender, System.EventArgs e)
		{
			// Built fresh on each click, so each message carries only the IDs listed now, with the
			// values they hold now.
			PrilavelS2F15Send s15 = new PrilavelS2F15Send( eqid );

			// An empty ID list sends nothing; go_flag is still cleared so a repeating timer keeps
			// ticking.
			if( vid_count == 0 ) {
				OutLog("  !! no ID setting");
				go_flag = 0;
				return;
			}

			IntPtr ptr_val;
			// A new DshEC per listed ID supplies that EC's id, format, size and current value
			// pointer for the message body.
			for(int i=0; i<vid_count; i++) {
				// EC情報を取得する
				DshEC cls = new DshEC(eqid,vid_list[i]);
				ptr_val = cls.value;
				s15.add_v_info(cls.id,cls.format,cls.size,ptr_val);
			}

			int ei;
			if( fm.get_send_mode() == 0 ) {
				// ** Call back mode
				ei = s15.send(ref eac,cback_s2f15,(uint)215);
	
				if( ei < 0 ) {
					go_flag = 0; 
					btnS2F15.Enabled=true;
				}
				OutLog("  send_class.send_S2F15() ei = " + ei);
			}else{
				//  *** Wait mode ***
				ei = s15.send_wait(ref eac);
				OutLog("  S2F15 send_wait() ei = " + ei);

				// The EAC is logged only when send_wait returns 0.
				if( ei == 0 ) {
					OutLog("    eac = " + eac);
				}

				go_flag = 0;
			}
		}

		// -------- S2F15 用 Callback 関数 -------
		private static int callback_S2F15(int eqid,		// eqid
			int end_status,									// end status 0:normal, -1:abort
			ref int eac,										// eac
			UInt32 upara)									// user para REVERSE 215
		{													// [        EC         ]
			// Unlike callback_S2F13, this posts to h_this, the window loaded last, and does not
			// check the handle for zero.
			DshLog.log("  ! send_class send_S2F15 Callback() end_status = "
				+ end_status + "\n");
			DshLog.log("    upara = " + upara + "\n");
			if( end_status == 0 ) {
				DshLog.log("    eac   = " + eac);
			}
			// Clears go_flag before notifying the window, so the next timer tick may send again.
			go_flag = 0;
			dsh_lib.SendMessage(h_this,WM_btn, BTN_S2F15, 1);
			return(0);
		}

//********************************************************
//    S2F29   ECID 名称一覧送信
//********************************************************
		private static PrilavelCallback.callback_s2f29   cback_s2f29 =
					   new PrilavelCallback.callback_s2f29(callback_S2F29);
		/// <summary>
		/// Receives the S2F29 reply; a new list is created before each send.
		/// </summary>
		private DshEC_NameList v_list;

		private void btnS2F29_Click(object sender, System.EventArgs e)
		{
			// A fresh list per send, so an earlier reply cannot mix into this one.
			v_list = new DshEC_NameList();

			PrilavelS2F29Send s29 = new PrilavelS2F29Send(eqid);
			for(int i=0;i<vid_count;i++) {
				s29.add_vid(vid_list[i]);
			}

			int ei;
			if( fm.get_send_mode() == 0 ) {  // *** call back mode ***
				// 229 comes back as upara in callback_S2F29.
				ei = s29.send_s2f29(ref v_list,cback_s2f29,(uint)229);
				if( ei < 0 ) {
					go_flag = 0;
					btnS2F29.Enabled=true;
				}
				OutLog("  send_class.send_S2F29() ei = " + ei);
			}else{										// *** wait mode ***
				ei = s29.send_wait(ref v_list);
				OutLog("  S2F29 send_wait() ei = " + ei);
				if( ei == 0 ) {
					// In wait mode the list is shown and released here; in callback mode
					// callback_S2F29 releases the list it receives.
					disp_v_info.disp_DshEC_NameList(ref v_list);
					v_list.Dispose();
				}

				go_flag = 0;
			}
		}

		// -------- S2F29 用 Callback 関数 -------
		private static int callback_S2F29(int eqid,		// eqid
			int end_status,									// end status 0:normal, -1:abort
			ref DshEC_NameList v_list,						// response info. 
			UInt32 upara)									// user para REVERSE 229
		{													// [        EC         ]
			// Logs the status and user parameter, shows the name list only on normal end, then
			// releases it in every case.
			DshLog.log("  ! send_class send_S2F29 Callback() end_status = "
				+ end_status + "\n");
			DshLog.log("    upara = " + upara + "\n");
			if( end_status == 0 ) {
				disp_v_info.disp_DshEC_NameList(ref v_list);
			}
			v_list.Dispose();
			v_list = null;

			// go_flag is cleared before WM_btn is sent, the same order as in the other callbacks.
			go_flag = 0;
			dsh_lib.SendMessage(
				h_this,WM_btn, BTN_S2F29, 1);
			return(0);
		}

//********************************************************
//    一定間隔で S2F元送信   タイマー制御
//********************************************************
		private static int go_flag = 0;
		/// <summary>
		/// Counts the timer ticks that actually started a send; WndProc and the tick handler show
		/// it in txtCount.
		/// </summary>
		private static int t_count = 0;

		//---------- 送信スタート
		private void btnEnable_Click(object sender, System.EventArgs e)
		{
			// Restarts the count and sends about every 10 ms, as long as each previous send has
			// finished.
			t_count = 0;
			timer1.Interval = 10;			// 10ms
			timer1.Enabled = true;
			btnEnable.Enabled=false;
			btnDisable.Enabled=true;
		}

		//--------- 送信ストップ
		private void btnDisable_Click(object sender, System.EventArgs e)
		{
			timer1.Enabled = false;
			btnEnable.Enabled=true;
			btnDisable.Enabled=false;
		}

		///------- タイマー 10ms 毎
		private void timer1_Tick(object sender, System.EventArgs e)
		{
			// Stopping the timer here and starting it again at the end restarts the 10 ms interval
			// after the send work returns.
			timer1.Enabled = false;
			// Ticks that find go_flag at 1 do nothing, so a slow callback-mode reply is never
			// overlapped by a new send.
			if( go_flag ==0 ) {
				go_flag = 1;
				t_count ++;

				txtCount.Text = t_count.ToString();
	
				// Mode 0 sends S2F13, mode 1 sends S2F15, and any other index, including 2, sends
				// S2F29.
				int mode = cbSelMsg.SelectedIndex;
				if( mode == 0 ) btnS2F13_Click(sender,e);
				else if( mode == 1 )   btnS2F15_Click(sender,e);
				else btnS2F29_Click(sender,e);
			}
			timer1.Enabled = true;
		}

//------------------------------------------------
// listen 用
//------------------------------------------------
		[PermissionSet(SecurityAction.Demand,Name="FullTrust")]
		protected override void WndProc(ref Message m)
		{
			int wpara;
			bool ok;

			switch(m.Msg) {

				// formDgv sends this message when it ends; clearing f_dgv makes post_closing skip
				// it and allows a new table to be opened.
				case 3009:				//  formDgv 終了
					btnShowDgv.Enabled = true;
					f_dgv = null;
					break;

				case WM_btn:				//  [WM_btn] 送信Ctr UpDaTe

					ok = true;
					// An LParam of 0 disables the chosen button and any other value enables it;
					// the callbacks always pass 1.
					if( (Int32)(IntPtr)m.LParam == 0 ) ok = false;

					wpara = (Int32)(IntPtr)m.WParam;
					// A WParam that matches no BTN_ code changes no button, but the count display
					// is still refreshed.
					switch( wpara ) {
					case BTN_S2F13:
						btnS2F13.Enabled = ok;
						break;
					case BTN_S2F15:
						btnS2F15.Enabled = ok;
						break;
					case BTN_S2F29:
						btnS2F29.Enabled = ok;
						break;
					}

					txtCount.Text = t_count.ToString();

					break;

			}

			// Every message, including the two handled above, also goes to the base form's
			// procedure.
			base.WndProc(ref m);
		}

//**********************************
//
//*********** demo単精度、倍精度
//
//**********************************
		private void button1_Click(object sender, System.EventArgs e)
		{
			//***** 単精度　VID=1028  "EC_SingleTest"
			float f = (float)1.234567;
			// Writes a float to ECID 1028 and a double to ECID 1029 through the typed set_value
			// overloads, logging each return code.
			double d = (double)9.543;

			DshEC cls = new DshEC(eqid,(uint)1028);
			int ret = cls.set_value(f);
			OutLog("  !! EC_Singletest. ei=" + ret);

			cls = new DshEC(eqid,(uint)1029);
			ret = cls.set_value(d);
			OutLog("  !! EC_Doubletest. ei=" + ret);
		}

//**********************************
//  *EQUIPMENT コンボボックス*
//**********************************
		//-------------------- コンボボックス
		private void cbId_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Shows the current value of the newly selected ECID in txtVal.
			refresh_val();
		}

		private void refresh_val()
		{
			// get_id also rebinds ec_class, which the value read below depends on.
			uint ecid = get_id();		// ecid, class更新, clear display
			if(ecid == UNDEFID) return;

			txtVal.Text = DshLib.ptr_to_string(
								ec_class.value, ec_class.format);
		}

//**********************************
//    情報一覧表 情報一覧表をオープンする
//**********************************
		private formDgv f_dgv = null;
		/// <summary>
		/// set_XDGV(0) is called before Show; the button stays disabled until formDgv sends message
		/// 3009 back to WndProc.
		/// </summary>
		private void btnShowDgv_Click(object sender, System.EventArgs e)
		{
			f_dgv = new formDgv();
			f_dgv.f_caller = this;
			f_dgv.set_XDGV(0);
			btnShowDgv.Enabled = false;
			f_dgv.Show();
		}

//----------
//  Form 関数 delegate をポストする
//----------
		private void post_closing()
		{
			// Asks the table form to close by setting its flag.
			if( f_dgv != null ) f_dgv.close_flag = 1;
		}

//**********************************
//    Function  配列ﾃﾞｰﾀ取得  btnGetArrayVal
//**********************************
		private void btnGetArrayVal_Click(object sender, System.EventArgs e)
		{
			// The rebind through get_id must come first, because get_array_value_by_format reads
			// ec_class.size and format.
			uint ecid = get_id();		// get [ malker name ] -> ecid
			if( !ec_class.valid ) return;

			get_array_value_by_format();
		}

		//--------------------------------
		//   配列デー取得 : フォーマットに合わせて、配列ﾃﾞｰﾀ取得
		//--------------------------------
		private void setup_int4_list()
		{
			// Fills the test pattern with i + 5, so element 0 is 5 and element 255 is 260.
			for( int i=0;i<MAX_ARRAY_SIZE;i++ ) {
				int4_list[i] = i + 5;
			}
		}
		//--------------------------------
		//    Function  配列ﾃﾞｰﾀ設定   btnSetArrayVal
		//--------------------------------
		private int[] int4_list = new int[MAX_ARRAY_SIZE];
		/// <summary>
		/// Number of ints that btnSetArrayVal writes: 256 at first and 100 once btnChangeSize has
		/// run; nothing in this form sets it back.
		/// </summary>
		private int new_asize = MAX_ARRAY_SIZE;

		private void btnSetArrayVal_Click(object sender, System.EventArgs e)
		{
			// The pattern is rebuilt before every write, so each write sends the same values.
			setup_int4_list();
			uint ecid = get_id();		// get [ malker name ] -> ecid
			if( !ec_class.valid ) return;

			//----- int4 array をデータに変換

			IntPtr ptr2 = 
				Marshal.AllocCoTaskMem(new_asize*4);
			// Copies only the first new_asize ints of the 256-element pattern into the unmanaged
			// buffer.
			Marshal.Copy(int4_list,0,ptr2,new_asize);
			// Logs the raw bytes that are about to be written.
			dsh_lib.hex_dump("*Eng4Class* -- EC btnSetArrayVal()",ptr2,new_asize*4);

			// A negative result is logged as a set error; the buffer is freed afterwards in either
			// case.
			if( ec_class.set_value(ptr2) < 0 ) OutLog("  !! set error");
			else OutLog("  set OK");
		
			Marshal.FreeCoTaskMem(ptr2);
		}
		//--------------------------------
		// get_array_value_by_format
		//--------------------------------
		private void get_array_value_by_format()
		{
			int ret = 0;

			int size = ec_class.size;

			// L (list) and A (text) values are not read by this array path and only log a notice.
			if( ec_class.format == IC.A || ec_class.format == IC.L ) {
				OutLog("!! this variable : L or A , no operation");
				return;
			}
			// A buffer of at least 8*1024*4 = 32768 bytes, enlarged to fit the array's elements of
			// up to 8 bytes each.
			IntPtr ptr1 = Marshal.AllocCoTaskMem(Math.Max(8*1024*4, ec_class.size * 8));

			// A negative result is logged as an error; otherwise disp_item_data decodes the buffer
			// with the EC's format and element count.
			ret = ec_class.get_value(ptr1);
			if(ret<0) {
				OutLog("!! ec_class.get_value() error");
			} else {
				disp_data_item.disp_item_data(
					ptr1,ec_class.format,ec_class.size);
			}

			Marshal.FreeCoTaskMem(ptr1);
		}
		//--------------------------------
		// size 変更：100項目
		//--------------------------------
		private void btnChangeSize_Click(object sender, System.EventArgs e)
		{
			// Also changes how many ints btnSetArrayVal writes later, so the two stay matched at
			// 100.
			new_asize = 100;
			uint ecid = get_id();	// ** put OUTPUT_VARIABLE data
			int ret = ec_class.resize_array(new_asize);
			if( ret < 0) {
				OutLog("!! ec_class.resize_array() error");
			}
		}
		//--------------------------------
		// size 変更：zero
		//--------------------------------
		private void btnChangeSizeZero_Click(object sender, System.EventArgs e)
		{
			uint ecid = get_id();	// ** put OUTPUT_VARIABLE data
			// Resizes the selected EC's array to zero elements; new_asize is left as it is.
			int ret = ec_class.resize_array(0);
			if( ret < 0) {
				OutLog("!! ec_class.resize_array_ZERO() error");
			}
		}

//**********************************
//    DshEC  LinkedList functions !!
//**********************************
		private uint[] list_vid = new uint[8];	//リストに設定する VID code

		/// <summary>
		/// Fills list_vid with IDs 1608 down to 1601, then writes a fixed unsigned value into each
		/// of those IDs through a separate DshEC, overwriting what they held, before any list call
		/// uses them.
		/// </summary>
		private void setup_vid_list()
		{
			list_vid[0] = 1608;			//lstPM_End;
			list_vid[1] = 1607;			//lstEH_SliderGap;
			list_vid[2] = 1606;			//lstEH_Close;
			list_vid[3] = 1605;			//lstEH_Open;
			list_vid[4] = 1604;			//lstPM_Host;	
			list_vid[5] = 1603;			//lstPM_Transfer;
			list_vid[6] = 1602;			//lstPM_Init;
			list_vid[7] = 1601;			//lstPM_Setup;

			// VIDをセットアップする
			DshEC clsValue = new DshEC();
			clsValue.set_id(1601);
			clsValue.set_value(201u);	// lstPM_Setup
			clsValue.set_id(1602);
			clsValue.set_value(200u);	// lstPM_Init
			clsValue.set_id(1603);
			clsValue.set_value(3111u);	// lstPM_Transfer
			clsValue.set_id(1604);
			clsValue.set_value(15829u);	// lstPM_Host
			clsValue.set_id(1605);
			clsValue.set_value(15859u);	// lstEH_Open
			clsValue.set_id(1606);
			clsValue.set_value(15812u);	// lstEH_Close
			clsValue.set_id(1607);
			clsValue.set_value(15826u);	// lstEH_SliderGap
			clsValue.set_id(1608);
			clsValue.set_value(15808u);	// lstPM_End
		}
	
		/// <summary>
		/// Size most recently requested for the selected EC's linked VID list; starts at 8.
		/// </summary>
		private int max_list_size = 8;

		//--------------------------------
		// リスト最大 サイズ変更
		//--------------------------------
		private void btnVidListSize_Click(object sender, System.EventArgs e)
		{
			// int.Parse throws FormatException for text that is not a number, before any list
			// change is made.
			int sval = int.Parse(txtListSize.Text.Trim());
			max_list_size = sval;
			// The linked IDs get their values before the selected EC's list is resized.
			setup_vid_list();
			uint ecid = get_id();	// ** put OUTPUT_VARIABLE data
			int ret = ec_class.resize_L_VidList(max_list_size);
			if( ret < 0) {
				OutLog("resize_L_VidList() error");
			} else {
				OutLog("resize_L_VidList() OK");
			}
		}

		//--------------------------------
		// リスト 最大サイズ = 0
		//--------------------------------
		private void btnVidListSizeZero_Click(object sender, System.EventArgs e)
		{
			// Resizes the selected EC's VID list to zero entries.
			max_list_size = 0;
			uint ecid = get_id();	// ** put OUTPUT_VARIABLE data
			int ret = ec_class.resize_L_VidList(max_list_size);
			if( ret < 0) {
				OutLog("resize_L_VidListZero() error");
			} else {
				OutLog("resize_L_VidListero() OK");
			}
		}

		//--------------------------------
		// リストに 1つ vid を設定
		//--------------------------------
		private void btnSetListOne_Click(object sender, System.EventArgs e)
		{
			// Starts at 1, so a count of 0 skips the loop and logs neither success nor error.
			int ret=1;
			setup_vid_list();
			uint ecid = get_id();	// ** put OUTPUT_VARIABLE data

			int sval = int.Parse(txtVidCount.Text.Trim());
			// Sets the list entries one at a time at positions 0 to count-1 and stops at the first
			// negative result, logging the failing index.
			for(int i=0; i<sval; i++ ) {
				ret = ec_class.set_L_VidList(list_vid[i],i);
				if( ret < 0 ) {
					OutLog("set_L_VidList() error  i="+i);
					break;
				}
			}
			// OK is logged only when the last call returned exactly 0.
			if( ret == 0 ) {
				OutLog("set_L_VidList() OK");
			}
		}

		//--------------------------------
		// リストに 全部 vid 設定
		//--------------------------------
		private void btnSetListAll_Click(object sender, System.EventArgs e)
		{
			int sval = int.Parse(txtVidCount.Text.Trim());
			setup_vid_list();
			uint ecid = get_id();	// ** put OUTPUT_VARIABLE data

			// Passes the whole list_vid array with the count in a single call, instead of the
			// per-entry loop of btnSetListOne.
			int ret = ec_class.set_L_VidList(list_vid,sval);
			if( ret < 0) {
				OutLog("set_L_VidList() error");
			} else {
				OutLog("set_L_VidList() OK");
			}
		}

	#region Windows Form Designer generated code
		/// <summary>
		/// Designer-built layout that wires every handler used above; timer1 is created inside
		/// components, so Dispose releases it, and txtListSize and txtVidCount start at "8", the
		/// length of list_vid.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.btnGetAll = new System.Windows.Forms.Button();
			this.btnQuit = new System.Windows.Forms.Button();
			this.btnGetUnits = new System.Windows.Forms.Button();
			this.btnCheckVal = new System.Windows.Forms.Button();
			this.btnGetArraySize = new System.Windows.Forms.Button();
			this.btnGetMax = new System.Windows.Forms.Button();
			this.btnGetFormat = new System.Windows.Forms.Button();
			this.btnGetMin = new System.Windows.Forms.Button();
			this.btnGetName = new System.Windows.Forms.Button();
			this.btnGetNominal = new System.Windows.Forms.Button();
			this.btnGetVal = new System.Windows.Forms.Button();
			this.btnSetVal = new System.Windows.Forms.Button();
			this.btnGetList = new System.Windows.Forms.Button();
			this.txtVal = new System.Windows.Forms.TextBox();
			this.label2 = new System.Windows.Forms.Label();
			this.cbId = new System.Windows.Forms.ComboBox();
			this.label1 = new System.Windows.Forms.Label();
			this.gbS2Fx = new System.Windows.Forms.GroupBox();
			this.cbSelMsg = new System.Windows.Forms.ComboBox();
			this.txtCount = new System.Windows.Forms.TextBox();
			this.btnEnable = new System.Windows.Forms.Button();
			this.btnDisable = new System.Windows.Forms.Button();
			this.label4 = new System.Windows.Forms.Label();
			this.btnS2F29 = new System.Windows.Forms.Button();
			this.label3 = new System.Windows.Forms.Label();
			this.lstId = new System.Windows.Forms.ListBox();
			this.btnS2F15 = new System.Windows.Forms.Button();
			this.btnS2F13 = new System.Windows.Forms.Button();
			this.label10 = new System.Windows.Forms.Label();
			this.btnAdd = new System.Windows.Forms.Button();
			this.label7 = new System.Windows.Forms.Label();
			this.btnReset = new System.Windows.Forms.Button();
			this.timer1 = new System.Windows.Forms.Timer(this.components);
			this.btnShowDgv = new System.Windows.Forms.Button();
			this.btnChangeSizeZero = new System.Windows.Forms.Button();
			this.btnChangeSize = new System.Windows.Forms.Button();
			this.btnSetArrayVal = new System.Windows.Forms.Button();
			this.btnGetArrayVal = new System.Windows.Forms.Button();
			this.label5 = new System.Windows.Forms.Label();
			this.txtListSize = new System.Windows.Forms.TextBox();
			this.label6 = new System.Windows.Forms.Label();
			this.txtVidCount = new System.Windows.Forms.TextBox();
			this.btnVidListSizeZero = new System.Windows.Forms.Button();
			this.btnSetListOne = new System.Windows.Forms.Button();
			this.btnSetListAll = new System.Windows.Forms.Button();
			this.btnVidListSize = new System.Windows.Forms.Button();
			this.gbS2Fx.SuspendLayout();
			this.SuspendLayout();
			// 
			// btnGetAll
			// 
			this.btnGetAll.Location = new System.Drawing.Point(128, 71);
			this.btnGetAll.Name = "btnGetAll";
			this.btnGetAll.Size = new System.Drawing.Size(104, 24);
			this.btnGetAll.TabIndex = 67;
			this.btnGetAll.Text = "ID全情報取得";
			this.btnGetAll.Click += new System.EventHandler(this.btnGetAll_Click);
			// 
			// btnQuit
			// 
			this.btnQuit.Location = new System.Drawing.Point(219, 756);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(52, 23);
			this.btnQuit.TabIndex = 66;
			this.btnQuit.Text = "閉じる";
			this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
			// 
			// btnGetUnits
			// 
			this.btnGetUnits.Location = new System.Drawing.Point(128, 241);
			this.btnGetUnits.Name = "btnGetUnits";
			this.btnGetUnits.Size = new System.Drawing.Size(104, 23);
			this.btnGetUnits.TabIndex = 65;
			this.btnGetUnits.Text = "物理単位名取得";
			this.btnGetUnits.Click += new System.EventHandler(this.btnGetUnits_Click);
			// 
			// btnCheckVal
			// 
			this.btnCheckVal.Location = new System.Drawing.Point(8, 239);
			this.btnCheckVal.Name = "btnCheckVal";
			this.btnCheckVal.Size = new System.Drawing.Size(104, 23);
			this.btnCheckVal.TabIndex = 64;
			this.btnCheckVal.Text = "値の妥当性ﾁｪｯｸ";
			this.btnCheckVal.Click += new System.EventHandler(this.btnCheckVal_Click);
			// 
			// btnGetArraySize
			// 
			this.btnGetArraySize.Location = new System.Drawing.Point(128, 207);
			this.btnGetArraySize.Name = "btnGetArraySize";
			this.btnGetArraySize.Size = new System.Drawing.Size(104, 23);
			this.btnGetArraySize.TabIndex = 63;
			this.btnGetArraySize.Text = "配列ｻｲｽﾞ取得";
			this.btnGetArraySize.Click += new System.EventHandler(this.btnGetArraySize_Click);
			// 
			// btnGetMax
			// 
			this.btnGetMax.Location = new System.Drawing.Point(8, 207);
			this.btnGetMax.Name = "btnGetMax";
			this.btnGetMax.Size = new System.Drawing.Size(104, 23);
			this.btnGetMax.TabIndex = 62;
			this.btnGetMax.Text = "最大値取得";
			this.btnGetMax.Click += new System.EventHandler(this.btnGetMax_Click);
			// 
			// btnGetFormat
			// 
			this.btnGetFormat.Location = new System.Drawing.Point(128, 175);
			this.btnGetFormat.Name = "btnGetFormat";
			this.btnGetFormat.Size = new System.Drawing.Size(104, 23);
			this.btnGetFormat.TabIndex = 61;
			this.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得";
			this.btnGetFormat.Click += new System.EventHandler(this.btnGetFormat_Click);
			// 
			// btnGetMin
			// 
			this.btnGetMin.Location = new System.Drawing.Point(8, 175);
			this.btnGetMin.Name = "btnGetMin";
			this.btnGetMin.Size = new System.Drawing.Size(104, 23);
			this.btnGetMin.TabIndex = 60;
			this.btnGetMin.Text = "最小値取得";
			this.btnGetMin.Click += new System.EventHandler(this.btnGetMin_Click);
			// 
			// btnGetName
			// 
			this.btnGetName.Location = new System.Drawing.Point(128, 143);
			this.btnGetName.Name = "btnGetName";
			this.btnGetName.Size = new System.Drawing.Size(104, 23);
			this.btnGetName.TabIndex = 59;
			this.btnGetName.Text = "変数名取得";
			this.btnGetName.Click += new System.EventHandler(this.btnGetName_Click);
			// 
			// btnGetNominal
			// 
			this.btnGetNominal.Location = new System.Drawing.Point(8, 143);
			this.btnGetNominal.Name = "btnGetNominal";
			this.btnGetNominal.Size = new System.Drawing.Size(104, 23);
			this.btnGetNominal.TabIndex = 58;
			this.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得";
			this.btnGetNominal.Click += new System.EventHandler(this.btnGetNominal_Click);
			// 
			// btnGetVal
			// 
			this.btnGetVal.Location = new System.Drawing.Point(128, 111);
			this.btnGetVal.Name = "btnGetVal";
			this.btnGetVal.Size = new System.Drawing.Size(104, 23);
			this.btnGetVal.TabIndex = 57;
			this.btnGetVal.Text = "変数値取得";
			this.btnGetVal.Click += new System.EventHandler(this.btnGetVal_Click);
			// 
			// btnSetVal
			// 
			this.btnSetVal.Location = new System.Drawing.Point(8, 111);
			this.btnSetVal.Name = "btnSetVal";
			this.btnSetVal.Size = new System.Drawing.Size(104, 23);
			this.btnSetVal.TabIndex = 56;
			this.btnSetVal.Text = "変数値設定";
			this.btnSetVal.Click += new System.EventHandler(this.btnSetVal_Click);
			// 
			// btnGetList
			// 
			this.btnGetList.Location = new System.Drawing.Point(8, 71);
			this.btnGetList.Name = "btnGetList";
			this.btnGetList.Size = new System.Drawing.Size(104, 23);
			this.btnGetList.TabIndex = 55;
			this.btnGetList.Text = "IDﾘｽﾄ表示";
			this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
			// 
			// txtVal
			// 
			this.txtVal.Location = new System.Drawing.Point(64, 39);
			this.txtVal.Name = "txtVal";
			this.txtVal.Size = new System.Drawing.Size(168, 19);
			this.txtVal.TabIndex = 54;
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(8, 39);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(48, 16);
			this.label2.TabIndex = 53;
			this.label2.Text = "値入力";
			// 
			// cbId
			// 
			this.cbId.Location = new System.Drawing.Point(64, 7);
			this.cbId.Name = "cbId";
			this.cbId.Size = new System.Drawing.Size(168, 20);
			this.cbId.TabIndex = 52;
			this.cbId.Text = "comboBox1";
			this.cbId.SelectedIndexChanged += new System.EventHandler(this.cbId_SelectedIndexChanged);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 7);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(56, 16);
			this.label1.TabIndex = 51;
			this.label1.Text = "ECID選択";
			// 
			// gbS2Fx
			// 
			this.gbS2Fx.Controls.Add(this.cbSelMsg);
			this.gbS2Fx.Controls.Add(this.txtCount);
			this.gbS2Fx.Controls.Add(this.btnEnable);
			this.gbS2Fx.Controls.Add(this.btnDisable);
			this.gbS2Fx.Controls.Add(this.label4);
			this.gbS2Fx.Controls.Add(this.btnS2F29);
			this.gbS2Fx.Controls.Add(this.label3);
			this.gbS2Fx.Controls.Add(this.lstId);
			this.gbS2Fx.Controls.Add(this.btnS2F15);
			this.gbS2Fx.Controls.Add(this.btnS2F13);
			this.gbS2Fx.Controls.Add(this.label10);
			this.gbS2Fx.Controls.Add(this.btnAdd);
			this.gbS2Fx.Controls.Add(this.label7);
			this.gbS2Fx.Controls.Add(this.btnReset);
			this.gbS2Fx.Location = new System.Drawing.Point(8, 462);
			this.gbS2Fx.Name = "gbS2Fx";
			this.gbS2Fx.Size = new System.Drawing.Size(263, 288);
			this.gbS2Fx.TabIndex = 82;
			this.gbS2Fx.TabStop = false;
			this.gbS2Fx.Text = "EC S2F13, S2F15, S2F29送信";
			// 
			// cbSelMsg
			// 
			this.cbSelMsg.Items.AddRange(new object[] {
				"S2F13",
				"S2F15",
				"S2F29"});
			this.cbSelMsg.Location = new System.Drawing.Point(105, 262);
			this.cbSelMsg.Name = "cbSelMsg";
			this.cbSelMsg.Size = new System.Drawing.Size(95, 20);
			this.cbSelMsg.TabIndex = 107;
			this.cbSelMsg.Text = "comboBox1";
			// 
			// txtCount
			// 
			this.txtCount.Location = new System.Drawing.Point(208, 234);
			this.txtCount.Name = "txtCount";
			this.txtCount.Size = new System.Drawing.Size(44, 19);
			this.txtCount.TabIndex = 106;
			this.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// btnEnable
			// 
			this.btnEnable.Location = new System.Drawing.Point(105, 233);
			this.btnEnable.Name = "btnEnable";
			this.btnEnable.Size = new System.Drawing.Size(95, 23);
			this.btnEnable.TabIndex = 105;
			this.btnEnable.Text = "連続送信開始";
			this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
			// 
			// btnDisable
			// 
			this.btnDisable.Location = new System.Drawing.Point(9, 233);
			this.btnDisable.Name = "btnDisable";
			this.btnDisable.Size = new System.Drawing.Size(90, 23);
			this.btnDisable.TabIndex = 104;
			this.btnDisable.Text = "連続送信停止";
			this.btnDisable.Click += new System.EventHandler(this.btnDisable_Click);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(177, 21);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(59, 14);
			this.label4.TabIndex = 99;
			this.label4.Text = "IDﾘｽﾄ";
			// 
			// btnS2F29
			// 
			this.btnS2F29.Location = new System.Drawing.Point(8, 196);
			this.btnS2F29.Name = "btnS2F29";
			this.btnS2F29.Size = new System.Drawing.Size(104, 23);
			this.btnS2F29.TabIndex = 98;
			this.btnS2F29.Text = "S2F29送信";
			this.btnS2F29.Click += new System.EventHandler(this.btnS2F29_Click);
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(21, 181);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(68, 19);
			this.label3.TabIndex = 97;
			this.label3.Text = "一覧要求";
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
			// btnS2F15
			// 
			this.btnS2F15.Location = new System.Drawing.Point(8, 145);
			this.btnS2F15.Name = "btnS2F15";
			this.btnS2F15.Size = new System.Drawing.Size(104, 23);
			this.btnS2F15.TabIndex = 94;
			this.btnS2F15.Text = "S2F15送信";
			this.btnS2F15.Click += new System.EventHandler(this.btnS2F15_Click);
			// 
			// btnS2F13
			// 
			this.btnS2F13.Location = new System.Drawing.Point(8, 96);
			this.btnS2F13.Name = "btnS2F13";
			this.btnS2F13.Size = new System.Drawing.Size(104, 23);
			this.btnS2F13.TabIndex = 93;
			this.btnS2F13.Text = "S2F13送信";
			this.btnS2F13.Click += new System.EventHandler(this.btnS2F13_Click);
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(21, 130);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(68, 19);
			this.label10.TabIndex = 88;
			this.label10.Text = "EC送信";
			// 
			// btnAdd
			// 
			this.btnAdd.Location = new System.Drawing.Point(8, 48);
			this.btnAdd.Name = "btnAdd";
			this.btnAdd.Size = new System.Drawing.Size(104, 23);
			this.btnAdd.TabIndex = 85;
			this.btnAdd.Text = "ECIDﾘｽﾄAdd";
			this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(21, 81);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(59, 18);
			this.label7.TabIndex = 83;
			this.label7.Text = "EC要求";
			// 
			// btnReset
			// 
			this.btnReset.Location = new System.Drawing.Point(8, 19);
			this.btnReset.Name = "btnReset";
			this.btnReset.Size = new System.Drawing.Size(104, 23);
			this.btnReset.TabIndex = 80;
			this.btnReset.Text = "ECIDﾘｽﾄReset";
			this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
			// 
			// timer1
			// 
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// btnShowDgv
			// 
			this.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(192, 255, 192);
			this.btnShowDgv.Location = new System.Drawing.Point(8, 429);
			this.btnShowDgv.Name = "btnShowDgv";
			this.btnShowDgv.Size = new System.Drawing.Size(104, 23);
			this.btnShowDgv.TabIndex = 103;
			this.btnShowDgv.Text = "情報一覧表";
			this.btnShowDgv.UseVisualStyleBackColor = false;
			this.btnShowDgv.Click += new System.EventHandler(this.btnShowDgv_Click);
			// 
			// btnChangeSizeZero
			// 
			this.btnChangeSizeZero.Location = new System.Drawing.Point(128, 302);
			this.btnChangeSizeZero.Name = "btnChangeSizeZero";
			this.btnChangeSizeZero.Size = new System.Drawing.Size(104, 23);
			this.btnChangeSizeZero.TabIndex = 107;
			this.btnChangeSizeZero.Text = "配列ｻｲｽﾞ=0";
			this.btnChangeSizeZero.Click += new System.EventHandler(this.btnChangeSizeZero_Click);
			// 
			// btnChangeSize
			// 
			this.btnChangeSize.Location = new System.Drawing.Point(8, 302);
			this.btnChangeSize.Name = "btnChangeSize";
			this.btnChangeSize.Size = new System.Drawing.Size(104, 23);
			this.btnChangeSize.TabIndex = 106;
			this.btnChangeSize.Text = "配列ｻｲｽﾞ変更";
			this.btnChangeSize.Click += new System.EventHandler(this.btnChangeSize_Click);
			// 
			// btnSetArrayVal
			// 
			this.btnSetArrayVal.Location = new System.Drawing.Point(128, 273);
			this.btnSetArrayVal.Name = "btnSetArrayVal";
			this.btnSetArrayVal.Size = new System.Drawing.Size(104, 23);
			this.btnSetArrayVal.TabIndex = 105;
			this.btnSetArrayVal.Text = "配列ﾃﾞｰﾀ設定";
			this.btnSetArrayVal.Click += new System.EventHandler(this.btnSetArrayVal_Click);
			// 
			// btnGetArrayVal
			// 
			this.btnGetArrayVal.Location = new System.Drawing.Point(8, 273);
			this.btnGetArrayVal.Name = "btnGetArrayVal";
			this.btnGetArrayVal.Size = new System.Drawing.Size(104, 23);
			this.btnGetArrayVal.TabIndex = 104;
			this.btnGetArrayVal.Text = "配列ﾃﾞｰﾀ取得";
			this.btnGetArrayVal.Click += new System.EventHandler(this.btnGetArrayVal_Click);
			// 
			// label5
			// 
			this.label5.AutoSize = true;
			this.label5.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.label5.Location = new System.Drawing.Point(74, 328);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(46, 11);
			this.label5.TabIndex = 115;
			this.label5.Text = "ﾘｽﾄｻｲｽﾞ";
			// 
			// txtListSize
			// 
			this.txtListSize.Location = new System.Drawing.Point(77, 342);
			this.txtListSize.Name = "txtListSize";
			this.txtListSize.Size = new System.Drawing.Size(28, 19);
			this.txtListSize.TabIndex = 114;
			this.txtListSize.Text = "8";
			this.txtListSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// label6
			// 
			this.label6.AutoSize = true;
			this.label6.Font = new System.Drawing.Font("MS UI Gothic", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.label6.Location = new System.Drawing.Point(133, 328);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(33, 11);
			this.label6.TabIndex = 113;
			this.label6.Text = "VID数";
			// 
			// txtVidCount
			// 
			this.txtVidCount.Location = new System.Drawing.Point(136, 342);
			this.txtVidCount.Name = "txtVidCount";
			this.txtVidCount.Size = new System.Drawing.Size(28, 19);
			this.txtVidCount.TabIndex = 112;
			this.txtVidCount.Text = "8";
			this.txtVidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			// 
			// btnVidListSizeZero
			// 
			this.btnVidListSizeZero.Location = new System.Drawing.Point(128, 367);
			this.btnVidListSizeZero.Name = "btnVidListSizeZero";
			this.btnVidListSizeZero.Size = new System.Drawing.Size(104, 23);
			this.btnVidListSizeZero.TabIndex = 111;
			this.btnVidListSizeZero.Text = "Listｻｲｽﾞ 0";
			this.btnVidListSizeZero.Click += new System.EventHandler(this.btnVidListSizeZero_Click);
			// 
			// btnSetListOne
			// 
			this.btnSetListOne.Location = new System.Drawing.Point(8, 396);
			this.btnSetListOne.Name = "btnSetListOne";
			this.btnSetListOne.Size = new System.Drawing.Size(104, 23);
			this.btnSetListOne.TabIndex = 110;
			this.btnSetListOne.Text = "List vid1個設定";
			this.btnSetListOne.Click += new System.EventHandler(this.btnSetListOne_Click);
			// 
			// btnSetListAll
			// 
			this.btnSetListAll.Location = new System.Drawing.Point(128, 396);
			this.btnSetListAll.Name = "btnSetListAll";
			this.btnSetListAll.Size = new System.Drawing.Size(104, 23);
			this.btnSetListAll.TabIndex = 109;
			this.btnSetListAll.Text = "List 全vid設定";
			this.btnSetListAll.Click += new System.EventHandler(this.btnSetListAll_Click);
			// 
			// btnVidListSize
			// 
			this.btnVidListSize.Location = new System.Drawing.Point(8, 367);
			this.btnVidListSize.Name = "btnVidListSize";
			this.btnVidListSize.Size = new System.Drawing.Size(104, 23);
			this.btnVidListSize.TabIndex = 108;
			this.btnVidListSize.Text = "Listｻｲｽﾞ変更";
			this.btnVidListSize.Click += new System.EventHandler(this.btnVidListSize_Click);
			// 
			// formEC
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(274, 782);
			this.Controls.Add(this.label5);
			this.Controls.Add(this.txtListSize);
			this.Controls.Add(this.label6);
			this.Controls.Add(this.txtVidCount);
			this.Controls.Add(this.btnVidListSizeZero);
			this.Controls.Add(this.btnSetListOne);
			this.Controls.Add(this.btnSetListAll);
			this.Controls.Add(this.btnVidListSize);
			this.Controls.Add(this.btnChangeSizeZero);
			this.Controls.Add(this.btnChangeSize);
			this.Controls.Add(this.btnSetArrayVal);
			this.Controls.Add(this.btnGetArrayVal);
			this.Controls.Add(this.btnShowDgv);
			this.Controls.Add(this.gbS2Fx);
			this.Controls.Add(this.btnGetAll);
			this.Controls.Add(this.btnQuit);
			this.Controls.Add(this.btnGetUnits);
			this.Controls.Add(this.btnCheckVal);
			this.Controls.Add(this.btnGetArraySize);
			this.Controls.Add(this.btnGetMax);
			this.Controls.Add(this.btnGetFormat);
			this.Controls.Add(this.btnGetMin);
			this.Controls.Add(this.btnGetName);
			this.Controls.Add(this.btnGetNominal);
			this.Controls.Add(this.btnGetVal);
			this.Controls.Add(this.btnSetVal);
			this.Controls.Add(this.btnGetList);
			this.Controls.Add(this.txtVal);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.cbId);
			this.Controls.Add(this.label1);
			this.Name = "formEC";
			this.Text = "formEC";
			this.Load += new System.EventHandler(this.formEC_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formEC_FormClosing);
			this.gbS2Fx.ResumeLayout(false);
			this.gbS2Fx.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	#endregion
	}
}
