/*
 * Builds an S3F17 carrier-action request from the form's combo boxes and text boxes, sends it once
 * or repeatedly, and shows the reply. The path runs from Load, which fills the selection lists, to
 * btnInit, which creates a fresh PrilavelCarAction and sets how many attributes may be added. Each
 * btnAdd click then appends one attribute, and btnSend passes the object to DshS3F17Send in
 * callback or block mode. Continuous sending is driven by timer1, which sends only while the
 * static ready_flag is 1. A successful reply sets ready_flag back to 1: directly in block mode, or
 * in the callback through a WM_s3f17count message to h_this that WndProc handles. The flags and
 * counters are static, so every open instance of this form shares them.
 */
using System;
using System.Windows.Forms;
using System.Security.Permissions;

namespace PrinoRix
{
    public partial class formS3F17 : Form
    {

        ///////////////////////////// Win32 Message to Form ////////////////////
        const int MAX_ID = 256;
        /// <summary>
        /// Message number that callback_s3f17 sends to h_this and WndProc matches; both sides must
        /// use the same value.
        /// </summary>
        const int WM_s3f17count = 3000;
        //帰るべきWin32のウィンドウハンドル
        public static System.IntPtr h_this = (System.IntPtr)0;
        ////////////////////////////////////////////////// below are VC++ mother class
        int carid_count;    // load gem data between 0-256(define in VC++)
        /// <summary>
        /// Both arrays are handed to get_id_list with MAX_ID as their capacity; only the first
        /// carid_count entries are read afterwards.
        /// </summary>
        string[] carid_list = new string[MAX_ID] ;
        string[] carname_list = new string[MAX_ID];
        /// <summary>
        /// Set to 1 by btnInit_Click; btnSend_Click refuses to send while it is anything else, so
        /// Init must come before Send.
        /// </summary>
        int cact_info_flag = 0; 
        ObdeLia.DshCarActionRsp rsp_info;
        /// <summary>
        /// Used by setup_list during Load, by FormClosing to clear formid.fS3F17[eqid], and by
        /// every request object, so it must hold the intended value before the form is shown.
        /// </summary>
        public int eqid = 0;

        /// <summary>
        /// Created here so FormClosing has an object to dispose even if Init was never pressed;
        /// btnInit_Click replaces it with a fully parameterised one.
        /// </summary>
        ObdeLia.PrilavelCarAction obj_info = new ObdeLia.PrilavelCarAction();

        /// <summary>
        /// Count of attributes added since the last Init; it is also used as the index into
        /// obj_info.list when ContentMap or SlotMap entries are filled.
        /// </summary>
        int next_attr = 0;
        /// <summary>
        /// Upper limit for next_attr, taken as cbAttrCount index + 1, so the range is 1 to 11.
        /// </summary>
        int attr_count = 0;

        public formS3F17()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Writes to DshLog, then calls CrLf on the main form after every entry.
        /// </summary>
        static void OutLog(string str)
        {
            DshLog.log(str);
            formMain.fm.CrLf();
        }
        ////////////////////////////////////////////////////////////////////////
        //// ロード時: カーリア情報読込、Actionリスト設定、Attrリスト設定、
        ////           MIDリスト表示、SUBSTIDリスト表示
        //// 表　　示: Action=Bind, Ptn=Port-1, Attr数=3, Interval=1000msec
        private void formS3F17_Load(object sender, EventArgs e)
        {
            this.Top = 0;
            // Places this form flush against the right edge of the main form.
            this.Left = formMain.fm.Left + formMain.fm.Width;
            // The handle is stored statically so the static callback can address this window.
            h_this = this.Handle;

            setup_list();       // DshCar setup
            setup_action();     // action list setting
            setup_attr();       // attr list setting
            lstAttr.Items.Clear();  // attr list clear
            setup_mid();        // mid no list
            setup_subst();      // substrate id list
     
            // Index 2 is "  3" attributes, and interval index 4 is "1000" ms, matching the
            // defaults listed above.
            cbAttrCount.SelectedIndex = 2;
            cbPort.SelectedIndex = 0;
            cbInterval.SelectedIndex = 4;   // 1000msec

        }

        //// Close時 ：gemオブジェクトを消去する、参照フォームをnullにする、親フォームボタンを活性フラグ
        private void formS3F17_FormClosing(object sender, FormClosingEventArgs e)
        {
            obj_info.Dispose();

            // Frees this equipment's slot and re-enables the main form's S3F17 button so the form
            // can be opened again.
            formid.fS3F17[eqid] = null;
            formMain.fm.btnS3F17.Enabled = true;
            class_form_info.reset_form_info(eqid, 25);
        }

        //// clsoeボタンイベント
        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        // DshCarオブジェクトget_id_list()でcarリストを受け取る
        // cbCarIdをクリアする
        // carの数だけcbCarIdに表示している
        // carが無い場合は "----" を表示している
        private void setup_list()
        {
            ObdeLia.DshCar car_info = new ObdeLia.DshCar(eqid);
            carid_count = car_info.get_id_list(carid_list, carname_list, MAX_ID);

            cbCarId.Items.Clear();
            // Shows "----" when no carrier exists; if any carrier is found, SelectedIndex = 0
            // below overwrites it with the first ID.
            cbCarId.Text = "----";
            if (carid_count > 0)
            {
                for (int i = 0; i < carid_count; i++)
                {
                    cbCarId.Items.Add(carid_list[i]);
                }
                cbCarId.SelectedIndex = 0;
            }
        }


        // action 12種をcbActionの表示用リストへ格納
        // action=Bind select
        private void setup_action()
        {
            // print screen 通りに設定
            cbAction.Items.Clear();

            cbAction.Items.Add("Bind");
            cbAction.Items.Add("CancelBind");
            cbAction.Items.Add("CancelCarrier");
            cbAction.Items.Add("CancelCarrierAtPort");
            cbAction.Items.Add("CancelCarrierNotification");
            cbAction.Items.Add("CancelCarrierOut");

            cbAction.Items.Add("CarrierIn");
            cbAction.Items.Add("CarrierNotification");
            cbAction.Items.Add("CarrierOut");
            cbAction.Items.Add("CarrierReCreate");
            cbAction.Items.Add("CarrierRelease");
            cbAction.Items.Add("ProceedWithCarrier");

            // The order of the Add calls defines each action's index; btnInit_Click passes the
            // text, not the index.
            cbAction.SelectedIndex   = 0;  // Bind selected
        }

        // attr配列11種をcbAttrIdの表示用リストへ格納
        private void setup_attr()
        {
            cbAttrId.Items.Clear();

            cbAttrId.Items.Add("ObjType");
            cbAttrId.Items.Add("ObjId");
            cbAttrId.Items.Add("Capacity");
            cbAttrId.Items.Add("CarrierAccessingStatus");

            cbAttrId.Items.Add("CarrierIDStatus");
            cbAttrId.Items.Add("ContentMap");
            cbAttrId.Items.Add("LocationID");
            cbAttrId.Items.Add("SlotMap");

            cbAttrId.Items.Add("SlotMapStatus");
            cbAttrId.Items.Add("SubStrateCount");
            cbAttrId.Items.Add("Usage");

            // btnAdd_Click's switch maps these indexes 0–10 to attribute values, so this order and
            // the case numbers must stay in step.
            cbAttrId.SelectedIndex = 0;     // ObjType select
        }

        private void setup_mid()
        {
            // Replaces the designer's "  1".."10" items with 25 MID entries; the ContentMap case
            // reads Items[i] for i below SlotCount, so SlotCount must not exceed 25.
            cbMid.Items.Clear();
            cbMid.Items.Add("MID-0001");
            cbMid.Items.Add("MID-0002");
            cbMid.Items.Add("MID-0003");
            cbMid.Items.Add("MID-0004");
            cbMid.Items.Add("MID-0005");
            cbMid.Items.Add("MID-0006");
            cbMid.Items.Add("MID-0007");
            cbMid.Items.Add("MID-0008");
            cbMid.Items.Add("MID-0009");
            cbMid.Items.Add("MID-0010");

            cbMid.Items.Add("MID-0011");
            cbMid.Items.Add("MID-0012");
            cbMid.Items.Add("MID-0013");
            cbMid.Items.Add("MID-0014");
            cbMid.Items.Add("MID-0015");
            cbMid.Items.Add("MID-0016");
            cbMid.Items.Add("MID-0017");
            cbMid.Items.Add("MID-0018");
            cbMid.Items.Add("MID-0019");
            cbMid.Items.Add("MID-0020");

            cbMid.Items.Add("MID-0021");
            cbMid.Items.Add("MID-0022");
            cbMid.Items.Add("MID-0023");
            cbMid.Items.Add("MID-0024");
            cbMid.Items.Add("MID-0025");

            cbMid.SelectedIndex = 0;
        }

        // substrate ID
        private void setup_subst()
        {
            // Same 25-entry rule as cbMid: the ContentMap case indexes this list up to SlotCount −
            // 1.
            cbSubstId.Items.Clear();
            cbSubstId.Items.Add("SUBST-0001");
            cbSubstId.Items.Add("SUBST-0002");
            cbSubstId.Items.Add("SUBST-0003");
            cbSubstId.Items.Add("SUBST-0004");
            cbSubstId.Items.Add("SUBST-0005");
            cbSubstId.Items.Add("SUBST-0006");
            cbSubstId.Items.Add("SUBST-0007");
            cbSubstId.Items.Add("SUBST-0008");
            cbSubstId.Items.Add("SUBST-0009");
            cbSubstId.Items.Add("SUBST-0010");

            cbSubstId.Items.Add("SUBST-0011");
            cbSubstId.Items.Add("SUBST-0012");
            cbSubstId.Items.Add("SUBST-0013");
            cbSubstId.Items.Add("SUBST-0014");
            cbSubstId.Items.Add("SUBST-0015");
            cbSubstId.Items.Add("SUBST-0016");
            cbSubstId.Items.Add("SUBST-0017");
            cbSubstId.Items.Add("SUBST-0018");
            cbSubstId.Items.Add("SUBST-0019");
            cbSubstId.Items.Add("SUBST-0020");

            cbSubstId.Items.Add("SUBST-0021");
            cbSubstId.Items.Add("SUBST-0022");
            cbSubstId.Items.Add("SUBST-0023");
            cbSubstId.Items.Add("SUBST-0024");
            cbSubstId.Items.Add("SUBST-0025");

            cbSubstId.SelectedIndex = 0;
        }

        ///////////////////////////////////// 表示更新ボタンイベント /////
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            setup_list();
        }

        ///////////////////////////////////// 初期設定ボタンイベント /////
        private void btnInit_Click(object sender, EventArgs e)
        {
            int act_idx = cbAction.SelectedIndex;   // .SelectedIndex:SelectComboBoxのアイテムに対するインデックス
            // Port-1 at index 0 becomes port 1, Port-2 becomes 2.
            int port_no = cbPort.SelectedIndex + 1; // 引数はPort-1から始まるので+1
            string id   = cbCarId.Text;              // .Text:指定項目の文字列

            attr_count = cbAttrCount.SelectedIndex + 1;
            // Restarting at 0 on each Init lets a new set of attributes be added to the new
            // object.
            next_attr = 0;

            obj_info = new ObdeLia.PrilavelCarAction(eqid, cbAction.Text, id, port_no);
            lstAttr.Items.Clear();
            cact_info_flag = 1;
            OutLog("BtnInit - next_attr=" + next_attr.ToString()
                                + " attr_count=" + attr_count.ToString());
        }

        ///////////////////////////////////// Attr追加ボタンイベント /////
        private void btnAdd_Click(object sender, EventArgs e)
        {
            OutLog("BtnAdd - next_attr=" + next_attr.ToString()
                                + " attr_count=" + attr_count.ToString());
            // Once attr_count attributes are added (for example 3 after choosing "  3"), further
            // clicks only log and return.
            if ( next_attr >= attr_count ) {
                OutLog("  !! all attr set already");
                return;
            }
            int attr_idx = cbAttrId.SelectedIndex;          // .SelectedIndex:SelectComboBoxのアイテムに対するインデックス
            // Fixed value sent for the ObjType attribute.
            string attr_str = "Objtype";                    // all_select=objecttype
            string name = cbAttrId.Text;                    // .Text:指定項目の文字列
            string id = cbCarId.Text;                       // .Text:指定項目の文字列

            // Parsed before the switch for every attribute, so non-numeric SlotCount text makes
            // Convert.ToInt32 throw even when adding Usage; "25" gives 25.
            int lot_size = Convert.ToInt32(txtSlotCount.Text);
            int i = 0;

            switch (attr_idx)
            {
                case 0:                          // ObjectType
                    obj_info.add_para(name, attr_str);
                    break;
                case 1:                          // ObjectID
                    obj_info.add_para(name, id);
                    break;
                case 2:                          // Capacity
                    obj_info.add_para(name, lot_size);
                    break;
                case 3:                          // CarrierAccessingStatus
                    obj_info.add_para(name, Convert.ToInt32(txtAccStatus.Text));
                    break;
                case 4:                          // CarrierIDStatus
                    obj_info.add_para(name, Convert.ToInt32(txtIdStatus.Text));
                    break;
                case 5:                          // ContentMap
                    obj_info.add_para(name, lot_size);
                    for (i = 0; i < lot_size; i++)
                    {
                        string mid_no = cbMid.Items[i].ToString();
                        string substid_id = cbSubstId.Items[i].ToString();
                        obj_info.list[next_attr].content_map.add_info(mid_no, substid_id);
                    }
                    break;
                case 6:                          // LocationID
                    obj_info.add_para(name, txtLocation.Text);
                    break;
                case 7:                          // SlotMap
                    obj_info.add_para(name, lot_size);
                    for (i = 0; i < lot_size; i++) {
                        // Adds slot numbers 1 to lot_size, for example 1, 2, 3 for lot_size 3.
                        obj_info.list[next_attr].slot_map.add_info(i + 1);      // "123"
                    }
                    break;
                case 8:                          // SlotMapStatus
                    obj_info.add_para(name, Convert.ToInt32(txtMapStatus.Text));
                    break;
                case 9:                          // SubstrateCount
                    obj_info.add_para(name, Convert.ToInt32(txtSubstCount.Text));
                    break;
                case 10:                          // Usage
                    obj_info.add_para(name, txtUsage.Text);
                    break;

                default:
                    // Reached when no attribute is selected (index −1); it returns before the list
                    // and next_attr change.
                    OutLog(" !! attr error ");
                    return;
            }
            lstAttr.Items.Add(cbAttrId.Text);   // 追加されたAttrIDをリストボックスへ表示する。
            next_attr++;
        }

        ///////////////////////////////////// 全Attr設定ボタンイベント /////
        private void btnSetAll_Click(object sender, EventArgs e)
        {
            // Index 10 allows 11 attributes, so the loop below can add every attribute 0 to 10
            // once, in list order.
            cbAttrCount.SelectedIndex = 10;
            btnInit_Click(sender, e);

            for (int i = 0; i <= 10; i++)
            {
                cbAttrId.SelectedIndex = i;
                btnAdd_Click(sender, e);
            }
        }

        //////////////////////////////////////S3F17送信ボタンイベント /////
        private void btnSend_Click(object sender, EventArgs e)
        {
            if (cact_info_flag != 1)
            {
                OutLog(" !! no data setting");
                return;
            }
            rsp_info = new ObdeLia.DshCarActionRsp();

            // Shows the request content before sending.
            disp_car_act_info.disp_DshCardAction(ref obj_info);

            ObdeLia.DshS3F17Send ss3f17 = new ObdeLia.DshS3F17Send(eqid, ref obj_info);

            int ei;
            // Mode 0 sends asynchronously and the result arrives in callback_s3f17; 317 is passed
            // as the user parameter.
            if (formMain.fm.get_send_mode() == 0) {         // callback mode
                ei = ss3f17.send_s3f17(
                            ref rsp_info,
                            cback_s3f17,
                            (uint)(317) );
                OutLog("  s3f17_info.send_s3f17() ei = " + ei.ToString());
            } else {                                        // block mode     
                ei = ss3f17.send_wait( ref rsp_info );
                OutLog("  S3F17 send_wait() ei = " + ei.ToString());
                // In block mode the reply is shown and disposed only when ei is 0, and continuous
                // sending counts it and lets the next tick send, as the callback does.
                if (ei == 0) {
                    disp_port.disp_DshCarActionRsp(ref rsp_info);
                    rsp_info.Dispose();
                    if (t1_enabled) {
                        send_count++;
                        txtCount.Text = send_count.ToString();
                        ready_flag = 1;
                    }
                }
            }

            // Only the displayed list is cleared; next_attr is not reset, so further Add clicks
            // stay refused until Init.
            lstAttr.Items.Clear();      // AttrList clear
        }

        //// callback
        //// 呼び出し後にDshCarActionRespのObjectを開放している
        static ObdeLia.PrilavelCallback.callback_s3f17 cback_s3f17 = new ObdeLia.PrilavelCallback.callback_s3f17(callback_s3f17);
        /// <summary>
        /// 1 means the next timer tick may send. It is cleared before each timed send and set again
        /// only after a reply with status 0, so there is at most one outstanding request.
        /// </summary>
        static int ready_flag = 0;
        static int cont_flag = 0;
        /// <summary>
        /// Number of successful replies during the current continuous run; reset when continuous
        /// sending starts.
        /// </summary>
        static int send_count = 0;
        static bool t1_enabled = false;
        /// <summary>
        /// Runs outside the form's instance, so it touches only static state and reaches the window
        /// through h_this.
        /// </summary>
        static int callback_s3f17(int eqid, int end_status, ref ObdeLia.DshCarActionRsp rsp_info, uint upara)
        {
            DshLog.log("  ! DshS3F17Send Callback() end_status = " + end_status.ToString() + "\r\n");
            if (end_status == 0)
            {
                disp_port.disp_DshCarActionRsp(ref rsp_info);
                // 連続送信時のM/S
                if(t1_enabled){
                    send_count++;
                    // SendMessage waits until WndProc has run on the window's thread, where
                    // txtCount can be updated.
                    ObdeLia.dsh_lib.SendMessage(h_this, WM_s3f17count, 0, 0);
                    ready_flag = 1;
                }
            }
            // Objectを開放する
            rsp_info.Dispose();
            return 0;
        }

        //// 連続送信開始ボタンイベント
        private void btnCont_Click(object sender, EventArgs e)
        {
            if (cont_flag == 0)
            {
                send_count = 0;
                txtCount.Text = send_count.ToString();
                cont_flag = 1;          // cont_flag ON !
                string s1 = cbInterval.Text;
                // The trimmed interval text is read in milliseconds, for example "1000" → 1000;
                // non-numeric text makes ToInt32 throw before the timer starts.
                timer1.Interval = System.Convert.ToInt32(cbInterval.Text.Trim());
                timer1.Enabled = true;
                t1_enabled = true;

                btnCont.Text = "S3F17送信停止";
                // Setting this to 1 lets the first tick send without waiting for a reply.
                ready_flag = 1;
            }
            else
            {
                cont_flag = 0;
                // Clearing both flags means a tick that is still pending cannot send.
                ready_flag = 0;
                timer1.Enabled = false;
                timer1.Enabled = false;

                btnCont.Text = "S3F17連続送信";
            }
        }

        private void timer1_Tick(object sender, EventArgs e)
        {
            if (cont_flag == 1 && ready_flag == 1)
            {
                // Cleared before sending so later ticks skip while a reply is pending; a reply
                // with nonzero status leaves it 0, which halts the run until it is restarted.
                ready_flag = 0;
                btnSend_Click(sender, e);
            }
        }

        ////////////////////// 送信カウント表示メッセージ処理
        // 送信回数表示
        // 次の送信を許可
        [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            switch (m.Msg)
            {
                case WM_s3f17count:
                    {
                        // Runs on the UI thread after the callback's SendMessage; it shows the
                        // count and allows the next tick to send.
                        txtCount.Text = send_count.ToString();
                        ready_flag = 1;
                    }
                    break;
            }
            // Every message, including WM_s3f17count, still goes to the base handler.
            base.WndProc(ref m);
        }
    }
}
