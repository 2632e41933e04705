/*
 * A Windows Forms window that keeps, for each stream number, a local list of function numbers and
 * mirrors it into an ObdeLia.DshSpool object built for eqid. Load places the form to the right of
 * the main form and fills the local table from GetSpoolInfo. Add, Erase and Reset change both the
 * local table and req_class. Set and Get push or pull one stream, and SetAll and GetAll walk every
 * cbStream entry. The lower group copies local lists into a PrilavelSpoolSend and sends S2F43, or
 * sends S6F23; the replies arrive in static callbacks that log them.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ObdeLia;

namespace PrinoRix
{
    public class formSPOOL : System.Windows.Forms.Form
    {
        /// <summary>
        /// Set by the caller before the form loads: Load builds req_class from it, the S2F43/S6F23
        /// senders receive it, and FormClosing uses it to index formid.fSPOOL.
        /// </summary>
        public int eqid;
        private formMain fm;
        private ObdeLia.DshSpool req_class;

        //
        //  コールバック用
        //  static にすること！
        //
        private static ObdeLia.DshSpoolRsp rsp_class = new ObdeLia.DshSpoolRsp();
        /// <summary>
        /// Held in static fields so the delegates stay reachable for as long as the type is loaded,
        /// whatever happens to the form instance; the target methods are static too, so they touch
        /// no form state.
        /// </summary>
        private static ObdeLia.PrilavelCallback.callback_s2f43 cback_s2f43 = new ObdeLia.PrilavelCallback.callback_s2f43(callback_S2F43);
        private static ObdeLia.PrilavelCallback.callback_s6f23 cback_s6f23 = new ObdeLia.PrilavelCallback.callback_s6f23(callback_S6F23);

        /// <summary>
        /// f_count is how many entries at the front of f_list are valid; slots past it may hold
        /// stale values and every reader stops at f_count.
        /// </summary>
        public struct TSP_LIST
        {
            public System.Int32 f_count;
            public System.Int32[] f_list;
        }

        /// <summary>
        /// Indexed directly by stream number, so stream 15 lives in s_f_list[15]; Load fills slots
        /// 1 to 127, and slot 0 keeps a null f_list.
        /// </summary>
        public TSP_LIST[] s_f_list = new TSP_LIST[128];

        /// <summary>
        /// Receives the S6F23 result by ref; btnS6F23_Click has a local of the same name, so this
        /// field is reached there only as formSPOOL.rsda.
        /// </summary>
        private static int rsda;
        private int w_count = 0;                                    // Stream数
        /// <summary>
        /// Collects stream lists through add_list until btnResetInfo replaces it with an empty
        /// instance.
        /// </summary>
        private ObdeLia.PrilavelSpoolSend send_class = new ObdeLia.PrilavelSpoolSend();

        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnResetAll;
        internal System.Windows.Forms.Button btnReset;
        internal System.Windows.Forms.Button btnGetAll;
        internal System.Windows.Forms.Button btnSetAll;
        internal System.Windows.Forms.Button btnGet;
        internal System.Windows.Forms.Button btnSet;
        internal System.Windows.Forms.Button btnErase;
        internal System.Windows.Forms.Button btnRefresh;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.Button btnAdd;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.ListBox lstFunction;
        internal System.Windows.Forms.ComboBox cbFunction;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.ComboBox cbStream;
        internal System.Windows.Forms.Label label1;
        private System.Windows.Forms.GroupBox gbSxFy;
        internal System.Windows.Forms.Label label8;
        internal System.Windows.Forms.ComboBox cbRsdc;
        internal System.Windows.Forms.Label label7;
        internal System.Windows.Forms.Label label6;
        private System.Windows.Forms.TextBox txtScount;
        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.Button btnS6F23;
        internal System.Windows.Forms.Button btnS2F43;
        internal System.Windows.Forms.Button btnAddInfo;
        internal System.Windows.Forms.Button btnResetInfo;

        private System.ComponentModel.IContainer components = null;

        public formSPOOL()
        {
            InitializeComponent();
        }

        /// <summary>
        /// req_class is created here, so every button handler depends on Load having run first.
        /// </summary>
        private void formSPOOL_Load(object sender, System.EventArgs e)
        {
            fm = formMain.fm;

            this.Top = 0;
            this.Left = fm.Left + fm.Width;

            // When ck_equip returns true, the S2F43/S6F23 group is disabled while the upper spool
            // controls stay usable.
            if (fm.ck_equip())
            {
                gbSxFy.Enabled = false;
            }

            // Index 0 selects stream "5" and function "1", so cbStream.Text parses in the handlers
            // from the start.
            cbStream.SelectedIndex = 0;
            cbFunction.SelectedIndex = 0;

            req_class = new ObdeLia.DshSpool(eqid);

            // Each stream gets 16 slots, which caps btnAdd; a positive GetSpoolInfo result becomes
            // the count, and zero or negative leaves 0.
            for (int i = 1; i < 128; i++)
            {
                s_f_list[i].f_count = 0;
                s_f_list[i].f_list = new int[16];

                int ret = req_class.GetSpoolInfo(i, s_f_list[i].f_list);
                if (ret > 0) s_f_list[i].f_count = ret;
            }
        }

        /// <summary>
        /// Frees this window's slot, re-enables the main form's Spool button and resets its form
        /// info, so a new spool window can be opened.
        /// </summary>
        private void formSPOOL_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            // フォーム終了
            formid.fSPOOL[eqid] = null;
            fm.btnSpool.Enabled = true;

            // 子画面が親画面より
            // 先に終了する処理
            class_form_info.reset_form_info(eqid,(int)type_win_idx.fSpool);
        }

        private void btnQuit_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        // =======================================================================
        //
        // =  見本用Sec.6-6 SPool command
        // 
        // ========================================================================
        private void btnAdd_Click(object sender, System.EventArgs e)
        {
            // Both combos hold decimal strings, so base-10 parsing gives the stream and function
            // numbers directly.
            int s = Convert.ToInt32(cbStream.Text, 10);
            int f = Convert.ToInt32(cbFunction.Text, 10);

            // j is the next free slot. With 16 slots, a stream holding 16 functions gives j = 16
            // >= 16, so the add is refused and logged before the list box or req_class is touched.
            int j = s_f_list[s].f_count;
            if (j >= s_f_list[s].f_list.Length)
            {
                OutLog("  !! function list full S=" + s.ToString());
                return;
            }
            lstFunction.Items.Add(cbFunction.Text);
            s_f_list[s].f_list[j] = f;
            s_f_list[s].f_count++;

            // sec 06-06 add

            req_class.add_func(s, f);

        }

        /// <summary>
        /// Reads only the local table, not req_class, so it shows what this form last stored for
        /// the selected stream.
        /// </summary>
        private void btnRefresh_Click(object sender, System.EventArgs e)
        {
            // 取込済みFunction リストの表示

            lstFunction.Items.Clear();

            int s = Convert.ToInt32(cbStream.Text, 10);

            for (int j = 0; j < s_f_list[s].f_count; j++)
            {
                lstFunction.Items.Add(s_f_list[s].f_list[j].ToString());
            }
        }

        private void btnErase_Click(object sender, System.EventArgs e)
        {
            // Function リストの消去

            lstFunction.Items.Clear();

            int s = Convert.ToInt32(cbStream.Text, 10);

            // Only the count is reset; the old values stay in the array but fall beyond f_count
            // and are never read.
            s_f_list[s].f_count = 0;

            // sec 06-06 add

            req_class.clear_stream(s);
        }

        private void btnSet_Click(object sender, System.EventArgs e)
        {
            // Spool情報設定
            int s = Convert.ToInt32(cbStream.Text, 10);

            // req_class 設定用

            int result = set_a_stream(s);
            if (result < 0) OutLog("  !! req_class.set() error");
            else
            {
                req_class.SetSpoolInfo(s);
                OutLog("  req_class.set() OK");
            }
            // 表示

            disp_spool_info(s);

        }

        /// <summary>
        /// Clearing first makes the req_class stream equal the local table; without it, functions
        /// already sent by btnAdd's add_func would be added a second time.
        /// </summary>
        private int set_a_stream(int s)
        {

            req_class.clear_stream(s);

            int count = s_f_list[s].f_count;
            if (count > 0)
            {
                for (int j = 0; j < count; j++)
                {
                    req_class.add_func(s, s_f_list[s].f_list[j]);

                    OutLog("** f = " + s_f_list[s].f_list[j].ToString());
                }
            }
            // Returns 0 on every path.
            return 0;
        }

        private void btnGet_Click(object sender, System.EventArgs e)
        {


            // Spool情報取得

            int[] f_list = new int[128];
            int s = Convert.ToInt32(cbStream.Text, 10);

            // Overwrites the local table from req_class before the list box is rebuilt, so the
            // refresh shows the fetched list.
            int result = get_a_stream(s);
            if (result < 0)
            {
                OutLog("  !! req_class.get() error "); return;
            }

            OutLog("  req_class.get() OK");

            // 取込済みFunction リストの表示

            btnRefresh_Click(sender, e);

            // 表示

            disp_spool_info(s);

        }

        /// <summary>
        /// A 128-entry buffer receives the result; a negative count returns -1 and leaves the local
        /// table as it was. Example: a count of 3 sets f_count to 3 and copies f_list[0..2] into
        /// the stream's 16-slot array.
        /// </summary>
        private int get_a_stream(int s)
        {
            int[] f_list = new int[128];
            int count = req_class.GetSpoolInfo(s, f_list);
            if (count < 0)
            {
                return -1;
            }

            s_f_list[s].f_count = count;

            if (count > 0)
            {
                for (int j = 0; j < count; j++)
                {
                    s_f_list[s].f_list[j] = f_list[j];
                }
            }
            return 0;
        }

        /// <summary>
        /// Queries req_class again rather than the local table, so the log shows what DshSpool
        /// holds after a Set or Get.
        /// </summary>
        private void disp_spool_info(int s)
        {
            // 表示

            int[] f_list = new int[128];
            int count = req_class.GetSpoolInfo(s, f_list);
            if (count < 0)
            {
                OutLog("----- S" + s.ToString() + " - none");
            }
            else
            {
                OutLog("----- S" + s.ToString() + " - Spool info -----");
                OutLog("    f count   = " + count.ToString());

                if (count > 0)
                {
                    for (int j = 0; j < count; j++)
                    {
                        OutLog("    " + j.ToString() + ". " + f_list[j].ToString());
                    }
                }
            }
            OutLog("");
        }

        private void btnSetAll_Click(object sender, System.EventArgs e)
        {
            // Each stream is reached by changing SelectedIndex so that cbStream.Text yields its
            // number, and each is set as Set does. The original selection is restored afterwards.
            // Per-stream errors are not logged here.
            int ss = cbStream.SelectedIndex;
            for (int i = 0; i < cbStream.Items.Count; i++)
            {
                cbStream.SelectedIndex = i;
                int s = Convert.ToInt32(cbStream.Text, 10);
                set_a_stream(s);
                req_class.SetSpoolInfo(s);
            }
            cbStream.SelectedIndex = ss;

        }

        /// <summary>
        /// Same walk as SetAll, pulling each stream into the local table; failures are ignored and
        /// the list box is not refreshed.
        /// </summary>
        private void btnGetAll_Click(object sender, System.EventArgs e)
        {
            int ss = cbStream.SelectedIndex;
            for (int i = 0; i < cbStream.Items.Count; i++)
            {
                cbStream.SelectedIndex = i;
                get_a_stream(Convert.ToInt32(cbStream.Text, 10));
            }
            cbStream.SelectedIndex = ss;
        }

        /// <summary>
        /// Clears the stream in req_class and locally, then rebuilds the list box, which now comes
        /// up empty.
        /// </summary>
        private void btnReset_Click(object sender, System.EventArgs e)
        {
            int s = Convert.ToInt32(cbStream.Text, 10);

            req_class.reset(s);
            s_f_list[s].f_count = 0;

            OutLog("  req_class.reset() S=" + s.ToString());

            // 取込済みFunction リストの表示

            btnRefresh_Click(sender, e);
        }

        /// <summary>
        /// reset() with no stream argument; locally only the streams listed in cbStream (5, 6, 7,
        /// 15) are zeroed, read from Items so the selection is never changed.
        /// </summary>
        private void btnResetAll_Click(object sender, System.EventArgs e)
        {
            req_class.reset();
            int ss = cbStream.SelectedIndex;
            for (int i = 0; i < cbStream.Items.Count; i++)
            {
                s_f_list[Convert.ToInt32(cbStream.Items[i].ToString(), 10)].f_count = 0;
            }
            cbStream.SelectedIndex = ss;

            // 取込済みFunction リストの表示

            btnRefresh_Click(sender, e);
        }

        /// <summary>
        /// Convert.ToInt32 throws FormatException if txtScount is not a number; the fresh
        /// PrilavelSpoolSend discards every stream added so far.
        /// </summary>
        private void btnResetInfo_Click(object sender, System.EventArgs e)
        {
            // TSPOOL_INFOのﾘｾｯﾄ
            w_count = Convert.ToInt32(txtScount.Text);    // Ｓの個数 入力用
            send_class = new ObdeLia.PrilavelSpoolSend();
        }

        private void btnAddInfo_Click(object sender, System.EventArgs e)
        {
            // TSPOOL_INFOへの追加
            int s = Convert.ToInt32(cbStream.Text, 10);
            // The whole 16-slot array is passed, with f_count telling how many leading entries are
            // valid.
            send_class.add_list(s, s_f_list[s].f_count, s_f_list[s].f_list);
            OutLog("  stream S" + s.ToString() + " set OK");
        }

        /// <summary>
        /// Logs the assembled stream lists first, then sends them with the shared static rsp_class
        /// and the static callback; the returned ei is logged.
        /// </summary>
        private void btnS2F43_Click(object sender, System.EventArgs e)
        {
            // 表示

            disp_spool.disp_DshSpoolSend(ref send_class);

            // S2F43送信 
            ObdeLia.PrilavelS2F43Send call_class = new ObdeLia.PrilavelS2F43Send(eqid, ref send_class);
            int ei = call_class.send_s2f43(ref rsp_class, cback_s2f43, 243);

            OutLog("  s2f43_class.send ei = " + ei.ToString());
        }

        /// <summary>
        /// Static, so it reaches no form state and logs through DshLog; the reply body is shown
        /// only when end_status is 0.
        /// </summary>
        private static int callback_S2F43(int eqid, int end_status, ref ObdeLia.DshSpoolRsp errinfo, uint upara)
        {
            // 要求で送信したDATAのreplyメッセージ

            DshLog.log("  ! send_class send_S2F43 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");

            if (end_status == 0)
            {
                disp_spool.disp_DshSpoolRsp(ref errinfo);
            }
            return 0;
        }

        /// <summary>
        /// cbRsdc.SelectedIndex is 0 or 1 for its two entries and -1 until the user picks one,
        /// because Load never selects an item.
        /// </summary>
        private void btnS6F23_Click(object sender, System.EventArgs e)
        {
            // 要求DATAのreply要求

            // RSDA
            int rsda = cbRsdc.SelectedIndex; // 転送要求 / 削除要求

            // S6F23 送信 
            ObdeLia.PrilavelS6F23Send call_class = new ObdeLia.PrilavelS6F23Send(eqid, rsda);
            // The local rsda goes to the constructor, while the static field is passed by ref to
            // the send; ei is not logged.
            int ei = call_class.send_s6f23(ref formSPOOL.rsda, cback_s6f23, 623);
        }

        /// <summary>
        /// Logs the returned rsda only when end_status is 0; other statuses log just the status and
        /// upara.
        /// </summary>
        private static int callback_S6F23(int eqid, int end_status, ref int rsda, uint upara)
        {
            // 要求で送信したDATAのreplyメッセージ

            DshLog.log("  ! send_class send_S6F23 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");

            if (end_status == 0)
            {
                DshLog.log("----- Request Spooled Data S6F23 response -----");
                DshLog.log("    rsda  = " + rsda.ToString());
            }
            return 0;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The cbStream items fix which streams the All buttons and Reset All touch; cbFunction
        /// offers odd function numbers 1 to 59, and layout is suspended until every control is
        /// added.
        /// </summary>
        private void InitializeComponent()
        {
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnResetAll = new System.Windows.Forms.Button();
            this.btnReset = new System.Windows.Forms.Button();
            this.btnGetAll = new System.Windows.Forms.Button();
            this.btnSetAll = new System.Windows.Forms.Button();
            this.btnGet = new System.Windows.Forms.Button();
            this.btnSet = new System.Windows.Forms.Button();
            this.btnErase = new System.Windows.Forms.Button();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.btnAdd = new System.Windows.Forms.Button();
            this.label3 = new System.Windows.Forms.Label();
            this.lstFunction = new System.Windows.Forms.ListBox();
            this.cbFunction = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.cbStream = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.gbSxFy = new System.Windows.Forms.GroupBox();
            this.label8 = new System.Windows.Forms.Label();
            this.cbRsdc = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.txtScount = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.btnS6F23 = new System.Windows.Forms.Button();
            this.btnS2F43 = new System.Windows.Forms.Button();
            this.btnAddInfo = new System.Windows.Forms.Button();
            this.btnResetInfo = new System.Windows.Forms.Button();
            this.gbSxFy.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(211, 455);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(49, 24);
            this.btnQuit.TabIndex = 67;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnResetAll
            // 
            this.btnResetAll.Location = new System.Drawing.Point(132, 206);
            this.btnResetAll.Name = "btnResetAll";
            this.btnResetAll.Size = new System.Drawing.Size(112, 24);
            this.btnResetAll.TabIndex = 66;
            this.btnResetAll.Text = "全ｽﾌﾟｰﾙ情報ﾘｾｯﾄ";
            this.btnResetAll.Click += new System.EventHandler(this.btnResetAll_Click);
            // 
            // btnReset
            // 
            this.btnReset.Location = new System.Drawing.Point(12, 206);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(108, 24);
            this.btnReset.TabIndex = 65;
            this.btnReset.Text = "ｽﾌﾟｰﾙ情報ﾘｾｯﾄ";
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            // 
            // btnGetAll
            // 
            this.btnGetAll.Location = new System.Drawing.Point(132, 174);
            this.btnGetAll.Name = "btnGetAll";
            this.btnGetAll.Size = new System.Drawing.Size(112, 24);
            this.btnGetAll.TabIndex = 64;
            this.btnGetAll.Text = "全ｽﾌﾟｰﾙ情報取得";
            this.btnGetAll.Click += new System.EventHandler(this.btnGetAll_Click);
            // 
            // btnSetAll
            // 
            this.btnSetAll.Location = new System.Drawing.Point(12, 174);
            this.btnSetAll.Name = "btnSetAll";
            this.btnSetAll.Size = new System.Drawing.Size(108, 24);
            this.btnSetAll.TabIndex = 63;
            this.btnSetAll.Text = "全ｽﾌﾟｰﾙ情報設定";
            this.btnSetAll.Click += new System.EventHandler(this.btnSetAll_Click);
            // 
            // btnGet
            // 
            this.btnGet.Location = new System.Drawing.Point(132, 142);
            this.btnGet.Name = "btnGet";
            this.btnGet.Size = new System.Drawing.Size(112, 24);
            this.btnGet.TabIndex = 62;
            this.btnGet.Text = "ｽﾌﾟｰﾙ情報取得";
            this.btnGet.Click += new System.EventHandler(this.btnGet_Click);
            // 
            // btnSet
            // 
            this.btnSet.Location = new System.Drawing.Point(12, 142);
            this.btnSet.Name = "btnSet";
            this.btnSet.Size = new System.Drawing.Size(108, 24);
            this.btnSet.TabIndex = 61;
            this.btnSet.Text = "Spool情報設定";
            this.btnSet.Click += new System.EventHandler(this.btnSet_Click);
            // 
            // btnErase
            // 
            this.btnErase.Location = new System.Drawing.Point(12, 102);
            this.btnErase.Name = "btnErase";
            this.btnErase.Size = new System.Drawing.Size(136, 24);
            this.btnErase.TabIndex = 60;
            this.btnErase.Text = "Func List消去";
            this.btnErase.Click += new System.EventHandler(this.btnErase_Click);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new System.Drawing.Point(12, 70);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(136, 24);
            this.btnRefresh.TabIndex = 59;
            this.btnRefresh.Text = "取込済みFunc List表示";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(164, 46);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(24, 16);
            this.label4.TabIndex = 58;
            this.label4.Text = "==>";
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(100, 38);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(64, 24);
            this.btnAdd.TabIndex = 57;
            this.btnAdd.Text = "Add Func";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(172, 6);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(72, 16);
            this.label3.TabIndex = 56;
            this.label3.Text = "Function list";
            // 
            // lstFunction
            // 
            this.lstFunction.ItemHeight = 12;
            this.lstFunction.Location = new System.Drawing.Point(188, 22);
            this.lstFunction.Name = "lstFunction";
            this.lstFunction.ScrollAlwaysVisible = true;
            this.lstFunction.Size = new System.Drawing.Size(56, 112);
            this.lstFunction.TabIndex = 55;
            // 
            // cbFunction
            // 
            this.cbFunction.Items.AddRange(new object[] {
            "1",
            "3",
            "5",
            "7",
            "9",
            "11",
            "13",
            "15",
            "17",
            "19",
            "21",
            "23",
            "25",
            "27",
            "29",
            "31",
            "33",
            "35",
            "37",
            "39",
            "41",
            "43",
            "45",
            "47",
            "49",
            "51",
            "53",
            "55",
            "57",
            "59"});
            this.cbFunction.Location = new System.Drawing.Point(52, 38);
            this.cbFunction.Name = "cbFunction";
            this.cbFunction.Size = new System.Drawing.Size(40, 20);
            this.cbFunction.TabIndex = 54;
            this.cbFunction.Text = "comboBox1";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(4, 38);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(56, 16);
            this.label2.TabIndex = 53;
            this.label2.Text = "Function";
            // 
            // cbStream
            // 
            this.cbStream.Items.AddRange(new object[] {
            "5",
            "6",
            "7",
            "15"});
            this.cbStream.Location = new System.Drawing.Point(52, 6);
            this.cbStream.Name = "cbStream";
            this.cbStream.Size = new System.Drawing.Size(40, 20);
            this.cbStream.TabIndex = 52;
            this.cbStream.Text = "comboBox1";
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(4, 6);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(48, 16);
            this.label1.TabIndex = 51;
            this.label1.Text = "Stream";
            // 
            // gbSxFy
            // 
            this.gbSxFy.Controls.Add(this.label8);
            this.gbSxFy.Controls.Add(this.cbRsdc);
            this.gbSxFy.Controls.Add(this.label7);
            this.gbSxFy.Controls.Add(this.label6);
            this.gbSxFy.Controls.Add(this.txtScount);
            this.gbSxFy.Controls.Add(this.label5);
            this.gbSxFy.Controls.Add(this.btnS6F23);
            this.gbSxFy.Controls.Add(this.btnS2F43);
            this.gbSxFy.Controls.Add(this.btnAddInfo);
            this.gbSxFy.Controls.Add(this.btnResetInfo);
            this.gbSxFy.Location = new System.Drawing.Point(6, 236);
            this.gbSxFy.Name = "gbSxFy";
            this.gbSxFy.Size = new System.Drawing.Size(260, 213);
            this.gbSxFy.TabIndex = 69;
            this.gbSxFy.TabStop = false;
            this.gbSxFy.Text = "S2F43(設定） S6F23(要求）送信";
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(25, 153);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(89, 15);
            this.label8.TabIndex = 108;
            this.label8.Text = "SPOOLﾃﾞｰﾀ要求";
            // 
            // cbRsdc
            // 
            this.cbRsdc.Items.AddRange(new object[] {
            "転送要求",
            "削除要求"});
            this.cbRsdc.Location = new System.Drawing.Point(118, 173);
            this.cbRsdc.Name = "cbRsdc";
            this.cbRsdc.Size = new System.Drawing.Size(109, 20);
            this.cbRsdc.TabIndex = 107;
            this.cbRsdc.Text = "comboBox1";
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(28, 100);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(82, 15);
            this.label7.TabIndex = 106;
            this.label7.Text = "SPOOLの設定";
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(139, 58);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(115, 32);
            this.label6.TabIndex = 105;
            this.label6.Text = "上の画面のStream,\r\nFunction Listの内容";
            // 
            // txtScount
            // 
            this.txtScount.Location = new System.Drawing.Point(172, 29);
            this.txtScount.Name = "txtScount";
            this.txtScount.Size = new System.Drawing.Size(39, 19);
            this.txtScount.TabIndex = 104;
            this.txtScount.Text = "1";
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(170, 15);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(61, 18);
            this.label5.TabIndex = 103;
            this.label5.Text = "Stream数";
            // 
            // btnS6F23
            // 
            this.btnS6F23.Location = new System.Drawing.Point(6, 171);
            this.btnS6F23.Name = "btnS6F23";
            this.btnS6F23.Size = new System.Drawing.Size(104, 23);
            this.btnS6F23.TabIndex = 102;
            this.btnS6F23.Text = "S6F23送信";
            this.btnS6F23.Click += new System.EventHandler(this.btnS6F23_Click);
            // 
            // btnS2F43
            // 
            this.btnS2F43.Location = new System.Drawing.Point(6, 115);
            this.btnS2F43.Name = "btnS2F43";
            this.btnS2F43.Size = new System.Drawing.Size(104, 23);
            this.btnS2F43.TabIndex = 101;
            this.btnS2F43.Text = "S2F43送信";
            this.btnS2F43.Click += new System.EventHandler(this.btnS2F43_Click);
            // 
            // btnAddInfo
            // 
            this.btnAddInfo.Location = new System.Drawing.Point(9, 58);
            this.btnAddInfo.Name = "btnAddInfo";
            this.btnAddInfo.Size = new System.Drawing.Size(127, 23);
            this.btnAddInfo.TabIndex = 100;
            this.btnAddInfo.Text = "TSPOOL_INFOへ追加";
            this.btnAddInfo.Click += new System.EventHandler(this.btnAddInfo_Click);
            // 
            // btnResetInfo
            // 
            this.btnResetInfo.Location = new System.Drawing.Point(9, 25);
            this.btnResetInfo.Name = "btnResetInfo";
            this.btnResetInfo.Size = new System.Drawing.Size(127, 23);
            this.btnResetInfo.TabIndex = 99;
            this.btnResetInfo.Text = "TSPOOL_INFOのﾘｾｯﾄ";
            this.btnResetInfo.Click += new System.EventHandler(this.btnResetInfo_Click);
            // 
            // formSPOOL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(269, 480);
            this.Controls.Add(this.gbSxFy);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnResetAll);
            this.Controls.Add(this.btnReset);
            this.Controls.Add(this.btnGetAll);
            this.Controls.Add(this.btnSetAll);
            this.Controls.Add(this.btnGet);
            this.Controls.Add(this.btnSet);
            this.Controls.Add(this.btnErase);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.lstFunction);
            this.Controls.Add(this.cbFunction);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cbStream);
            this.Controls.Add(this.label1);
            this.Name = "formSPOOL";
            this.Text = "formSPOOL";
            this.Load += new System.EventHandler(this.formSPOOL_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formSPOOL_FormClosing);
            this.gbSxFy.ResumeLayout(false);
            this.gbSxFy.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
