using System;
using System.Windows.Forms;
using ObdeLia;

namespace PrinoRix
{
    public partial class formPort : Form
    {
        public int eqid = 0;
        private DshPortAction port_info;
        private int para_count = 0;
        private PrilavelPortActionRsp rsp_info;
        private PrilavelPortAccess acc_info;
        private DshPortAccessRsp rspacc_info;
        private DshPortGroupAction gport_info = new DshPortGroupAction();
        private int gpara_count = 0;
        private PrilavelPortActionRsp grsp_info;

        private static PrilavelCallback.callback_s3f25 cback_s3f25 = new PrilavelCallback.callback_s3f25(callback_s3f25);
        private static PrilavelCallback.callback_s3f27 cback_s3f27 = new PrilavelCallback.callback_s3f27(callback_s3f27);
        private static PrilavelCallback.callback_s3f23 cback_s3f23 = new PrilavelCallback.callback_s3f23(callback_s3f23);

        public formPort()
        {
            InitializeComponent();
        }

        private static void OutLog(string str)
        {
            DshLog.log(str);
            formMain.fm.CrLf();
        }

        private void formPort_Load(object sender, EventArgs e)
        {
            this.Top = 0;
            this.Left = formMain.fm.Left + formMain.fm.Width;

            port_info = new DshPortAction();
            acc_info = new PrilavelPortAccess();

            cbAction.Items.Clear();
            cbAction.Items.Add("ReserveAtPort");
            cbAction.Items.Add("CancelReserveAtPort");
            cbAction.Items.Add("ChangeServiceStatus");
            cbAction.SelectedIndex = 0;

            cbPort.Items.Clear();
            cbPort.Items.Add("Port-1");
            cbPort.Items.Add("Port-2");
            cbPort.SelectedIndex = 0;

            cbPname.Items.Clear();
            cbPname.Items.Add("PARA00001");
            cbPname.Items.Add("PARA00002");
            cbPname.Items.Add("PARA00003");
            cbPname.SelectedIndex = 0;

            cbPval.Items.Clear();
            cbPval.Items.Add("PVAL00001");
            cbPval.Items.Add("PVAL00002");
            cbPval.Items.Add("PVAL00003");
            cbPval.SelectedIndex = 0;

            cbAccess.Items.Clear();
            cbAccess.Items.Add("Manual");
            cbAccess.Items.Add("Auto");
            cbAccess.SelectedIndex = 0;

            cbPortA.Items.Clear();
            cbPortA.Items.Add("Port-1");
            cbPortA.Items.Add("Port-2");
            cbPortA.SelectedIndex = 0;

            //--- group

            cbGAction.Items.Clear();
            cbGAction.Items.Add("ReserveAtPort");
            cbGAction.Items.Add("CancelReserveAtPort");
            cbGAction.Items.Add("ChangeServiceStatus");
            cbGAction.SelectedIndex = 0;

            cbGroup.Items.Clear();
            cbGroup.Items.Add("Group-1");
            cbGroup.Items.Add("Group-2");
            cbGroup.SelectedIndex = 0;

            cbGPname.Items.Clear();
            cbGPname.Items.Add("PARA00001");
            cbGPname.Items.Add("PARA00002");
            cbGPname.Items.Add("PARA00003");
            cbGPname.SelectedIndex = 0;

            cbGPval.Items.Clear();
            cbGPval.Items.Add("PVAL00001");
            cbGPval.Items.Add("PVAL00002");
            cbGPval.Items.Add("PVAL00003");
            cbGPval.SelectedIndex = 0;

            btnInit_Click(sender, e);

            btnInitA_Click(sender, e);
        }

        private void formPort_FormClosing(object sender, FormClosingEventArgs e)
        {
            port_info.Dispose();
            acc_info.Dispose();

            formid.fPORT[eqid] = null;
            formMain.fm.btnPort.Enabled = true;
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void btnInit_Click(object sender, EventArgs e)
        {
            para_count = 0;
            txtCount.Text = para_count.ToString();

            string act = cbAction.Text;
            int port = cbPort.SelectedIndex + 1;

            port_info.set_info(act, port);
            lstPara.Items.Clear();
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            para_count++;
            txtCount.Text = para_count.ToString();

            string pname = cbPname.Text;
            string pval = cbPval.Text;

            port_info.add_para(pname, pval);
            lstPara.Items.Add(pname);
        }

        private void btnSetAll_Click(object sender, EventArgs e)
        {
            para_count = 3;
            txtCount.Text = para_count.ToString();

            btnInit_Click(sender, e);

            for (int j = 0; j < cbPname.Items.Count; j++)
            {
                cbPname.SelectedIndex = j;
                cbPval.SelectedIndex = j;
                btnAdd_Click(sender, e);
            }
        }

        private void btnSend_Click(object sender, EventArgs e)
        {
            disp_port.disp_DshPortAction(ref port_info);

            PrilavelS3F25Send sname = new PrilavelS3F25Send(eqid, ref port_info);
            rsp_info = new PrilavelPortActionRsp();

            int ei = sname.send_s3f25(ref rsp_info, cback_s3f25, 315);
            OutLog(" s3f25_info.send_s3f25() ei = " + ei.ToString());

            lstPara.Items.Clear();
        }

        private static int callback_s3f25(int eqid, int end_status, ref PrilavelPortActionRsp rsp_info, uint upara)
        {
            DshLog.log(" ! callback_s3f25() callback end_status = " + end_status.ToString() + "\r\n");

            if (end_status == 0)
            {
                disp_port.disp_DshPortActionRsp(ref rsp_info);
            }
            rsp_info.Dispose();
            return 0;
        }

        private void btnInitA_Click(object sender, EventArgs e)
        {
            int mode = cbAccess.SelectedIndex;
            int cnt = Convert.ToInt32(txtCountA.Text);

            acc_info = new PrilavelPortAccess(eqid, mode);

            lstPort.Items.Clear();
        }

        private void btnAddPort_Click(object sender, EventArgs e)
        {
            int port = cbPortA.SelectedIndex + 1;
            acc_info.add_port(port);
            lstPort.Items.Add(cbPortA.Text);
        }

        private void btnAddAllPort_Click(object sender, EventArgs e)
        {
            txtCountA.Text = "2";
            btnInitA_Click(sender, e);

            for (int i = 0; i <= 1; i++)
            {
                cbPortA.SelectedIndex = i;
                btnAddPort_Click(sender, e);
            }
        }

        private void btnSendA_Click(object sender, EventArgs e)
        {
            disp_port.disp_DshPortAccess(ref acc_info);

            PrilavelS3F27Send sname = new PrilavelS3F27Send(eqid, ref acc_info);
            rspacc_info = new DshPortAccessRsp();

            int ei = sname.send_s3f27(ref rspacc_info, cback_s3f27, 327);
            OutLog(" s3f27_info.send_s3f27() ei = " + ei.ToString());

            lstPort.Items.Clear();
        }

        private static int callback_s3f27(int eqid, int end_status, ref DshPortAccessRsp rsp_info, uint upara)
        {
            DshLog.log(" ! send_s3f27() callback() end_status = " + end_status.ToString() + "\r\n");
            if (end_status == 0)
            {
                disp_port.disp_DshPortAccessRsp(ref rsp_info);
            }
            rsp_info.Dispose();
            return 0;
        }

        private void btnGInit_Click(object sender, EventArgs e)
        {
            gpara_count = 0;
            txtGCount.Text = gpara_count.ToString();

            string act = cbGAction.Text;
            string group = cbGroup.Text;

            gport_info.set_info(act, group);
            lstGPara.Items.Clear();
        }

        private void btnGAdd_Click(object sender, EventArgs e)
        {
            gpara_count++;
            txtGCount.Text = gpara_count.ToString();

            string pname = cbGPname.Text;
            string pval = cbGPval.Text;

            gport_info.add_para(pname, pval);
            lstGPara.Items.Add(pname);
        }

        private void btnGSetAll_Click(object sender, EventArgs e)
        {
            int para_cnt = 3;
            txtGCount.Text = para_cnt.ToString();

            btnGInit_Click(sender, e);

            for (int j = 0; j < para_cnt; j++)
            {
                cbGPname.SelectedIndex = j;
                cbGPval.SelectedIndex = j;
                btnGAdd_Click(sender, e);
            }
        }

        private void btnGSend_Click(object sender, EventArgs e)
        {
            disp_port.disp_DshPortGroupAction(ref gport_info);

            PrilavelS3F23Send send = new PrilavelS3F23Send(eqid, ref gport_info);
            grsp_info = new PrilavelPortActionRsp();

            if (formMain.fm.get_send_mode() == 0)
            {
                int ei = send.send_s3f23(ref grsp_info, cback_s3f23, 323);
                OutLog("  s3f23_info.send_s3f23() ei = " + ei.ToString());
            }
            else
            {
                int ei = send.send_wait(ref grsp_info);
                OutLog("  S3F23 send_wait() ei = " + ei.ToString());
                if (ei == 0) disp_port.disp_DshPortActionRsp(ref grsp_info);
            }

            lstGPara.Items.Clear();
        }

        private static int callback_s3f23(int eqid, int end_status, ref PrilavelPortActionRsp grsp_info, uint upara)
        {
            DshLog.log("  ! callback_s3f23() callback end_status = " + end_status.ToString() + "\r\n");

            if (end_status == 0)
            {
                disp_port.disp_DshPortActionRsp(ref grsp_info);
            }
            grsp_info.Dispose();
            return 0;
        }
    }
}
