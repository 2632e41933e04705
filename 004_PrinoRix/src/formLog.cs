using System;
using System.IO;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace PrinoRix
{
    public partial class formLog : Form
    {
        //FormMainから参照可
        public static ListBox LogList = new ListBox();
        private static int log_count = 0;
        public formMain fm;
        // 0x1:ロード完了　0x2:Close要求
        public int tag;
        //サイズ調整
        private int org_h, org_w;
        private int ofs_T, ofs_L;
        private int td_H;
        private int bd_H;
        private int td_W;
        private StreamWriter strm;
        //ログ用定数
        private const int MAX_LOG_LINE = 3000;
        private const int LOG_MARGINE = 500;
        private string log_file = "GemClassDemo.log";

        public formLog()
        {
            InitializeComponent();
        }

        //ロード（初期化）
        private void formLog_Load(object sender, EventArgs e)
        {
            this.Left = 0; this.Top = 0;
            this.org_h = this.Height; this.org_w = this.Width;
            this.ofs_T = this.txtLog.Location.Y; this.ofs_L = this.txtLog.Location.X;
            this.td_H = this.Height - this.txtLog.Height; this.td_W = this.Width - this.txtLog.Width;
            this.bd_H = this.Height - this.btnErase.Top;
            //
            this.txtLog.Clear();
            cbLogOnOff.SelectedIndex = 1;
            strm = new StreamWriter(log_file);
            //
            this.tag = 0x1;
        }

        //クローズ
        private void formLog_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (this.tag != 0x2)
            {
                e.Cancel = true;
            }
            else
            {
                this.strm.Close();
                this.tag = 0x0;
            }
        }

        //サイズ変更
        private void formLog_Resize(object sender, EventArgs e)
        {
            if (this.tag == 0x0)
            {
                //※ロード完了していない場合は何もしない
                return;
            }
            this.txtLog.Height = this.Height - this.td_H;
            this.txtLog.Width = this.Width - this.td_W;

            this.btnErase.Top = this.Height - this.bd_H;
            this.label6.Top = this.Height - this.bd_H + 3;
            this.cbLogOnOff.Top = this.Height - this.bd_H;
            this.labCount.Top = this.Height - this.bd_H + 3;
        }

        //ＷＮＤプロシージャを追加
        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            if (m.Msg == 3001)
            {
                //メッセージ送信
                string tmpStr = "";
                string msgStr = Marshal.PtrToStringAnsi(m.WParam);
                if (this.cbLogOnOff.SelectedIndex == 1)
                {
                    this.txtLog.AppendText(msgStr);
                    log_count += 1;
                    LogList.Items.Add(msgStr);
                    if (LogList.Items.Count > MAX_LOG_LINE)
                    {
                        for (int i = 0; i < LOG_MARGINE; i++)
                            LogList.Items.RemoveAt(0);
                        //Log On時
                        this.txtLog.Clear();
                        this.txtLog.Visible = false;
                        for (int i = 0; i < LogList.Items.Count; i++)
                            this.txtLog.AppendText(LogList.Items[i].ToString());
                        this.txtLog.Visible = true;
                    }
                }
                if (msgStr != "\n" && msgStr != "\r\n")
                {
                    tmpStr = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fff") + " ";
                }
                this.strm.Write(tmpStr + msgStr);
                this.strm.Flush();
                this.labCount.Text = log_count.ToString();
            }
            base.WndProc(ref m);
        }

        //LogListの消去と表示を一緒に消去
        private void btnErase_Click(object sender, EventArgs e)
        {
            this.txtLog.Clear();
            LogList.Items.Clear();
        }

        //ログファイルのリセット
        private void btnResetFile_Click(object sender, EventArgs e)
        {
            if (dlg_id.DlgConfirm("ﾛｸﾞﾌｧｲﾙのﾘｾｯﾄ確認", "リセットしてもよろしいですか ?"))
            {
                this.strm.Close();
                File.Delete(this.log_file);
                strm = new StreamWriter(log_file);
            }
        }
    }
}
