using System;
using System.Windows.Forms;
using ObdeLia;

namespace PrinoRix
{
    public partial class formS2F49 : Form
    {
        private const int MAX_ID = 256;
        public int eqid = 0;
        private int carid_count;
        private string[] carid_list = new string[MAX_ID];
        private string[] carname_list = new string[MAX_ID];
        private PrilavelRCmdRsp rsp_info;
        private PrilavelERCmd cmd_info;
        private static PrilavelCallback.callback_s2f49 cback_s2f49 = new PrilavelCallback.callback_s2f49(callback_s2f49);

        public formS2F49()
        {
            InitializeComponent();
        }

        private void formS2F49_Load(object sender, EventArgs e)
        {
            this.Top = 0;
            this.Left = formMain.fm.Left + formMain.fm.Width;
            cbCmd.SelectedIndex = 0;

            DshCar carinfo = new DshCar(eqid);
            carid_count = carinfo.get_id_list(carid_list, carname_list, MAX_ID);
            cbCarid.Items.Clear();
            cbCarid.Text = "----";
            if (carid_count > 0)
            {
                for (int i = 0; i < carid_count; i++)
                {
                    cbCarid.Items.Add(carid_list[i]);
                }
                cbCarid.SelectedIndex = 0;
            }
            cbPara.SelectedIndex = 0;
        }

        private void formS2F49_FormClosing(object sender, FormClosingEventArgs e)
        {
            formid.fS2F49[eqid] = null;
            formMain.fm.btnS2F49.Enabled = true;
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            Close();
        }

        private static void OutLog(string str)
        {
            DshLog.log(str);
            formMain.fm.CrLf();
        }

        private void btnSend_Click(object sender, EventArgs e)
        {
            if (carid_count < 1)
            {
                MessageBox.Show("!! ｷｬﾘｱが登録されていません。", "No Carrier ID",
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            cmd_info = new PrilavelERCmd();
            cmd_info.objspec = txtObjspec.Text;
            cmd_info.cmd = cbCmd.Text;
            cmd_info.add_para("CARRIERID", cbCarid.Text);
            cmd_info.add_para("PPNAME", cbPara.Text);

            PrilavelS2F49Send s2f49 = new PrilavelS2F49Send(eqid, ref cmd_info);
            disp_erc_info.disp_DshERCmd(ref cmd_info);

            rsp_info = new PrilavelRCmdRsp();
            int ei;
            if (formMain.fm.get_send_mode() == 0)
            {
                ei = s2f49.send_s2f49(ref rsp_info, cback_s2f49, 249);
                OutLog("  s2f49_info.send_s2f49() ei = " + ei);
            }
            else
            {
                ei = s2f49.send_wait(ref rsp_info);
                OutLog("  S2F49 send_wait() ei = " + ei);
                if (ei == 0)
                {
                    disp_rc_info.disp_DshRCmdRsp(ref rsp_info);
                    rsp_info.Dispose();
                }
            }
            s2f49.Dispose();
            cmd_info.Dispose();
        }

        private static int callback_s2f49(int eqid, int end_status, ref PrilavelRCmdRsp rspinfo, uint upara)
        {
            DshLog.log("  ! s2f49_info.send_s2f49 end_status = " + end_status + "\r\n");
            if (end_status == 0)
            {
                disp_rc_info.disp_DshRCmdRsp(ref rspinfo);
            }
            rspinfo.Dispose();
            return 0;
        }
    }
}
