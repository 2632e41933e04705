using System;
using System.IO;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using ObdeLia;

namespace PrinoRix
{
    public partial class formDebug : Form
    {
        private formMain fm;
        public static ListBox LogList = new ListBox();
        private static int log_count = 0;
        private static bool opt_mem_leak_ck_flag;
        private static int opt_eng_send_recv_log;
        private static bool opt_dshdr2_socket_log;
        private static bool opt_class_logA;
        private static bool opt_master_trace_log;
        private static bool opt_class_logD;
        private static int opt_common_log_mode;
        public static bool close_enable = false;
        private const int CLM_N = 22;
        private StreamWriter strm;
        private const string log_file = "debug.log";
        private const string opt_file = "opt.txt";
        private int tagx = 0;
        private int d_mh;
        private int d_mw;
        private const int MAX_LOG_LINE = 3000;
        private const int LOG_MARGINE = 500;
        private const string ena_file = "class_enable.txt";
        private static StreamWriter strmOptW;
        private static StreamReader strmOptR;
        private static object syncObject = new object();

        public formDebug()
        {
            InitializeComponent();
        }

        private void formDebug_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;

            this.Top = 0;
            this.Left = fm.Left + fm.Width;

            PrilavelDebug.set_trace_form_handle(this.Handle);
            PrilavelDebug.set_trace_WM(3002);

            if (!File.Exists(log_file))
                strm = new StreamWriter(log_file);
            else
                strm = new StreamWriter(log_file, true);

            PrilavelDebug.init_PrilavelDebug();

            load_enable_flag();

            // ｵﾌﾟｼｮﾝﾃﾞｰﾀの呼び出し
            load_opt_data();

            // ｵﾌﾟｼｮﾝﾃﾞｰﾀの設定
            set_opt_data();

            // formDebug 上に配置された cbDbgX に各クラス名を設定する
            cbDbgX.Items.Clear();
            for (int i = 0; i <= 187; i++)
                cbDbgX.Items.Add(PrilavelDebug.get_class_name(i));

            // セル選択項目の初期設定
            cbDbgX.SelectedIndex = 0;
            cbEnable.SelectedIndex = 1;

            // formDebug サイズの記憶
            d_mh = this.Height - txtLog.Height;
            d_mw = this.Width - txtLog.Width;
            tagx = 1;
        }

        //---------------------------------------------------------------
        // formDebug　終了処理
        //             X が押された時
        //---------------------------------------------------------------
        private void formDebug_FormClosing(object sender, FormClosingEventArgs e)
        {
            formMain.fm.btnDebug.Enabled = true;
            save_enable_flag();

            this.Visible = false;
            save_opt_data();

            if (!close_enable)
            {
                e.Cancel = true;
                return;
            }

            strm.Close();
        }

        //---------------------------------------------------------------
        // アクション
        //---------------------------------------------------------------
        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            input_opt_data();
            set_opt_data();
            save_opt_data();
            dsh_lib.DshBeepAccept();
        }

        private void btnErase_Click(object sender, EventArgs e)
        {
            LogClear();
        }

        private void btnSet_Click(object sender, EventArgs e)
        {
            // cbEnable における設定 Enable? Disable?の判断
            bool enable_flag = true;
            if (cbEnable.SelectedIndex == 0)
                enable_flag = false;

            // cbEnable の値を見て指定されたクラスのトレースをセットする。
            PrilavelDebug.set_trace_flag(cbDbgX.SelectedIndex, enable_flag);

            OutLog(" set class " + cbDbgX.Text + " " + cbEnable.Text);

            disp_class_debug(cbDbgX.SelectedIndex);
            save_enable_flag();
        }

        private void btnClearAllCount_Click(object sender, EventArgs e)
        {
            OutLog("<全new/dis/finｶｳﾝﾄのﾘｾｯﾄ>");
            for (int i = 0; i < cbDbgX.Items.Count; i++)
                PrilavelDebug.reset_trace_count(i);
        }

        private void btnEnableAll_Click(object sender, EventArgs e)
        {
            // 全てのクラスのトレースを有効にする。
            for (int i = 0; i < cbDbgX.Items.Count; i++)
                PrilavelDebug.set_trace_flag(i, true);
            OutLog("all class trace enabled");
            OutLog("");
            save_enable_flag();
        }

        private void btnDisableAll_Click(object sender, EventArgs e)
        {
            // 全てのクラスのトレースを無効にする
            for (int i = 0; i < cbDbgX.Items.Count; i++)
                PrilavelDebug.set_trace_flag(i, false);
            OutLog("all class trace disabled");
            OutLog("");
            save_enable_flag();
        }

        private void out_count(int i, int n, int d, int f)
        {
            string name_str = cbDbgX.Items[i].ToString().PadRight(CLM_N, ' ');
            OutLog(" " + name_str + " new=" + n.ToString().PadLeft(7) +
                   "  dis=" + d.ToString().PadLeft(7) +
                   "  (fin=" + f.ToString().PadLeft(7) + ")");
        }

        private void btnCount_Click(object sender, EventArgs e)
        {
            int n = 0, d = 0, f = 0;
            int jx = cbDbgX.SelectedIndex; // 選択されたクラスの番号

            int j = PrilavelDebug.get_trace_count(jx, ref n, ref d, ref f); //個別クラスカウント
            if (j < 0)
            {
                OutLog("not available");
                return;
            }

            OutLog("<個別表示>");
            out_count(jx, n, d, f);
        }

        private void btnAllCount_Click(object sender, EventArgs e)
        {
            int n = 0, d = 0, f = 0;

            OutLog("<全ｸﾗｽnew/dis/fin実績ｶｳﾝﾄ表示>");
            for (int i = 0; i < cbDbgX.Items.Count; i++)
            {
                // (i) クラスに対する現在の加算メモリ(new/dispose カウント)を取得する
                if (PrilavelDebug.get_trace_count(i, ref n, ref d, ref f) >= 0)
                    out_count(i, n, d, f);
            }
        }

        private void btnUse_Click(object sender, EventArgs e)
        {
            OutLog("<new/dis/fin実績ｸﾗｽ表示>");

            int n = 0, d = 0, f = 0;
            int cnt = 0;
            for (int i = 0; i < cbDbgX.Items.Count; i++)
            {
                if (PrilavelDebug.get_trace_count(i, ref n, ref d, ref f) < 0) continue;
                if (n == 0 && d == 0 && f == 0) continue;
                cnt++;
                out_count(i, n, d, f);
            }
            if (cnt == 0) OutLog("    none");
            else OutLog("    total " + cnt.ToString());
        }

        private void btnNEQ_Click(object sender, EventArgs e)
        {
            OutLog("<new/disｶｳﾝﾄ不一致表示>");

            int n = 0, d = 0, f = 0;
            int cnt = 0;
            for (int i = 0; i < cbDbgX.Items.Count; i++)
            {
                if (PrilavelDebug.get_trace_count(i, ref n, ref d, ref f) < 0) continue;
                if (n == d) continue;
                cnt++;
                out_count(i, n, d, f);
            }
            if (cnt == 0) OutLog("    none");
            else OutLog("    total " + cnt.ToString());
        }

        private void btnResetFile_Click(object sender, EventArgs e)
        {
            if (!dlg_id.DlgConfirm("ﾃﾞﾊﾞｯｸﾞﾛｸﾞﾌｧｲﾙのﾘｾｯﾄ確認", "リセットしてもよろしいですか ?"))
                return;

            strm.Close();
            File.Delete(log_file);
            strm = new StreamWriter(log_file);
        }

        private void set_opt_data()
        {
            if (!fm.btnStart.Enabled)
                dsh_lib.DshSetMemLeakCkFlag(opt_mem_leak_ck_flag ? 1 : 0);

            // common.log収集モードの設定
            DshEngine.set_common_log_mode(opt_common_log_mode, 6);

            // 送受信系ログの記録モードの設定
            DshEngine.set_engine_debug_mode(opt_eng_send_recv_log);

            // Dshdr2.Socket put/get packet ログの記録モードの設定
            HSMS.D_SetDebugMode(Convert.ToInt32(opt_dshdr2_socket_log));

            // ドライバーのクラスログの記録
            PrilavelDebug.enable_log(opt_class_logA);

            // 各クラスのトレース記録の書き込み許可をセット
            PrilavelDebug.enable_trace_log(opt_master_trace_log);
        }

        private void disp_opt_data()
        {
            ckClassLog.Checked = opt_class_logA;
            ckClassLogN.Checked = opt_master_trace_log;
            ckClassLogD.Checked = opt_class_logD;
            ckDshdr2Socket.Checked = opt_dshdr2_socket_log;
            ckGemLibSendQ.Checked = (opt_eng_send_recv_log & 2) != 0;
            ckGemLibRecvQ.Checked = (opt_eng_send_recv_log & 1) != 0;
            ckCommonLogMode.Checked = opt_common_log_mode == 1;
            ckEngineMemLeakCheck.Checked = opt_mem_leak_ck_flag;
        }

        //---------------------------------------------------------------
        // option data の取り出し
        //---------------------------------------------------------------
        private void input_opt_data()
        {
            opt_class_logA = ckClassLog.Checked;
            opt_master_trace_log = ckClassLogN.Checked;
            opt_class_logD = ckClassLogD.Checked;
            opt_dshdr2_socket_log = ckDshdr2Socket.Checked;

            opt_eng_send_recv_log &= ~2;
            if (ckGemLibSendQ.Checked) opt_eng_send_recv_log |= 2;

            opt_eng_send_recv_log &= ~1;
            if (ckGemLibRecvQ.Checked) opt_eng_send_recv_log |= 1;

            opt_mem_leak_ck_flag = ckEngineMemLeakCheck.Checked;

            opt_common_log_mode = ckCommonLogMode.Checked ? 1 : 0;
        }

        //
        // デバッグ用出力
        //
        private void OutLog(string str)
        {
            lock (syncObject)
            {
                str = str + "\r\n"; // txtLog への書き込み
                txtLog.AppendText(str);
                log_count++;

                LogList.Items.Add(str);
                if (LogList.Items.Count > MAX_LOG_LINE)
                {
                    for (int i = 0; i < LOG_MARGINE; i++)
                        LogList.Items.RemoveAt(0);

                    // 先頭500行を捨てる
                    txtLog.Clear();
                    txtLog.Visible = false;
                    for (int i = 0; i <= LogList.Items.Count - 1; i++)
                        txtLog.AppendText(LogList.Items[i].ToString());
                    txtLog.Visible = true;
                }
            }
        }

        private void LogClear()
        {
            lock (syncObject)
            {
                txtLog.Clear();
            }
        }

        private void disp_class_debug(int x)
        {
            OutLog("  " + cbDbgX.Items[x].ToString() + " = " + cbEnable.Items[cbEnable.SelectedIndex].ToString());
        }

        //
        // enable/disable flag の save & load
        // 保存時は gfm からそのまま保存するのではなく、
        // 中間ファイルを経由。
        // dll の変数に直接歩くのではなく、関数を通すので。
        // 日本語の取り扱いは避けておいた方が無難なためのもの。
        //
        public static void save_enable_flag()
        {
            // option file open
            strmOptW = new StreamWriter(ena_file);

            for (int i = 0; i <= 187; i++)
            {
                int n = PrilavelDebug.get_trace_flag(i) ? 1 : 0;

                //scriptファイル への書き込み
                strmOptW.Write(i.ToString() + "\n");
                strmOptW.Write(n.ToString() + "\n");
            }
            strmOptW.Close();
        }

        public static void load_enable_flag()
        {
            if (!File.Exists(ena_file))
                return;
            strmOptR = new StreamReader(ena_file);

            for (int i = 0; i <= 187; i++)
            {
                string st = strmOptR.ReadLine();
                // check
                if (st == null) break;
                int x = Convert.ToInt32(st);

                // read option flag value
                st = strmOptR.ReadLine();
                if (st == null) break;
                int n = Convert.ToInt32(st);

                PrilavelDebug.set_trace_flag(x, n != 0);
            }
            strmOptR.Close();
        }

        //---------------------------------------------------------------
        // オプション　保存 & 読み込み
        //---------------------------------------------------------------
        public void save_opt_data()
        {
            // option file open
            strmOptW = new StreamWriter(opt_file);

            strmOptW.Write("opt_eng_send_recv_log\n" + opt_eng_send_recv_log.ToString() + "\n");
            strmOptW.Write("opt_dshdr2_socket_log\n" + opt_dshdr2_socket_log.ToString() + "\n");
            strmOptW.Write("opt_class_logA\n" + opt_class_logA.ToString() + "\n");
            strmOptW.Write("opt_master_trace_log\n" + opt_master_trace_log.ToString() + "\n");
            strmOptW.Write("opt_class_logD\n" + opt_class_logD.ToString() + "\n");
            strmOptW.Write("opt_mem_leak_ck_flag\n" + opt_mem_leak_ck_flag.ToString() + "\n");
            strmOptW.Write("opt_common_log_mode\n" + opt_common_log_mode.ToString() + "\n");

            strmOptW.Close();

            disp_opt_data();
        }

        private void load_opt_data()
        {
            if (!File.Exists(opt_file))
                return;
            strmOptR = new StreamReader(opt_file);
            string stx;
            while ((stx = strmOptR.ReadLine()) != null)
            {
                string name = stx;
                if (name != "opt_eng_send_recv_log" && name != "opt_dshdr2_socket_log" &&
                    name != "opt_class_logA" && name != "opt_master_trace_log" &&
                    name != "opt_class_logD" && name != "opt_mem_leak_ck_flag" &&
                    name != "opt_common_log_mode")
                {
                    OutLog("!! opt.txt file error");
                    break;
                }

                // read option flag value
                if ((stx = strmOptR.ReadLine()) == null) break;

                switch (name)
                {
                    case "opt_eng_send_recv_log": opt_eng_send_recv_log = Convert.ToInt32(stx); break;
                    case "opt_dshdr2_socket_log": opt_dshdr2_socket_log = get_bool_v(stx); break;
                    case "opt_class_logA": opt_class_logA = get_bool_v(stx); break;
                    case "opt_master_trace_log": opt_master_trace_log = get_bool_v(stx); break;
                    case "opt_class_logD": opt_class_logD = get_bool_v(stx); break;
                    case "opt_mem_leak_ck_flag": opt_mem_leak_ck_flag = get_bool_v(stx); break;
                    case "opt_common_log_mode": opt_common_log_mode = Convert.ToInt32(stx); break;
                }
            }

            strmOptR.Close();

            disp_opt_data();
        }

        private bool get_bool_v(string str)
        {
            if (str == "False") return false;
            return true;
        }

        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            if (m.Msg == 3002)
            {
                string ut = DateTime.Now.ToString("HH:mm:ss.fff") + " ";
                string str = Marshal.PtrToStringAnsi(m.WParam);

                if (opt_class_logD)
                    OutLog(ut + str);

                if (str == "\r\n" || str == "\n")
                    ut = "";
                strm.Write(ut + str);
                strm.Flush();
            }
            base.WndProc(ref m);
        }

        private void formDebug_Resize(object sender, EventArgs e)
        {
            if (tagx == 0)
                return;

            txtLog.Height = this.Height - d_mh;
            txtLog.Width = this.Width - d_mw;
        }
    }
}
