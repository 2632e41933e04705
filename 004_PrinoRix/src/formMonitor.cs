using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using ObdeLia;

namespace PrinoRix
{
    public partial class formMonitor : Form
    {
        public formMain fm;
        private int eqid = 0;      //EQ id

        public int load_port = 1;     // ﾛｰﾄﾞしたﾎﾟｰﾄ no.

        public formMonitor()
        {
            InitializeComponent();
        }

        private void formEqSim_Load(object sender, EventArgs e)
        {
            this.Top = 0;
            fm = formMain.fm;
            eqid = fm.eqid;
            this.Left = fm.Left + fm.Width;
            DshWpInfo.wp_monitor = this;
            DshWpInfo.set_monitor_state(0);  //stop
            init_set();
            disp_car_direction(0, 1);
        }

        private void init_set()
        {
            btn_control(false);
            cbCarId.Items.Clear();
            cbCarId.Items.Add("CARID_01");
            cbCarId.Items.Add("CARID_02");
            cbCarId.Items.Add("CARID_03");
            cbCarId.SelectedIndex = 0;
            txtAlarm.Text = "";
            txtTMsg.Text = "";
        }

        private void formEqSim_FormClosing(object sender, FormClosingEventArgs e)
        {
            DshWpInfo.set_monitor_state(-1); //closing
            formMain.f_monitor = null;
            formMain.fm.btnMonitor.Enabled = true;
            DshWpInfo.wp_monitor = null;
            class_form_info.reset_form_info(eqid, 19);
        }

        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        private void btn_control(bool f)
        {
            btnOnline.Enabled = f;
            btnOffline.Enabled = f;
            btnRemote.Enabled = f;
            btnLocal.Enabled = f;
            btnAuto.Enabled = f;
            btnManual.Enabled = f;
            btnProcStart.Enabled = f;
            btnLoad1.Enabled = f;
            btnLoad2.Enabled = f;
            btnUnload.Enabled = f;
            btnLoadEnd.Enabled = f;
            btnVerifyId.Enabled = f;
            btnSlotMap.Enabled = f;
            btnProcEnd.Enabled = f;
            btnOpenFoup.Enabled = f;
        }

        private void disp_car_direction(int dir, int ptn)
        {
            string s = (dir == 0) ? "" : (dir == 1) ? "▲" : "▼";
            if (ptn == 1)
            {
                labFw11.Text = s;
                labFw12.Text = s;
            }
            else if (ptn == 2)
            {
                labFw21.Text = s;
                labFw22.Text = s;
            }
            else
            {
                labFw11.Text = "";
                labFw12.Text = "";
                labFw21.Text = "";
                labFw22.Text = "";
            }
        }

        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            int para = (int)m.WParam;
            int ptn;

            switch (m.Msg - 3000)
            {
                case 0:   //wm_wp_sim_init(3000)
                    btn_control(false);
                    disp_car_direction(0, 1);
                    break;
                case 1:   //wm_wp_change_sv 21 (3001)
                    disp_car_direction(para, (int)m.LParam);
                    break;
                case 7:   //wm_wp_change_lid   (3007)
                    cbCarId.SelectedIndex = para;
                    break;
                case 8:   //wm_wp_change_ppid (3008)
                    txtPPID.Text = Marshal.PtrToStringAnsi(m.WParam);
                    break;
                case 9:   //wm_wp_change_prjid (3009)
                    txtPrjId.Text = Marshal.PtrToStringAnsi(m.WParam);
                    break;
                case 10:  //wm_wp_change_cjid (3010)
                    txtCjId.Text = Marshal.PtrToStringAnsi(m.WParam);
                    break;
                case 11:  //wm_wp_change_usage (3011)
                    txtUsage.Text = Marshal.PtrToStringAnsi(m.WParam);
                    break;
                case 12:  //wm_wp_change_location (3012)
                    txtLocation.Text = Marshal.PtrToStringAnsi(m.WParam);
                    break;
                case 13:  //wm_wp_change_control (3013)
                    set_control_mode(para);
                    break;
                case 14:  //wm_wp_change_access (3014)
                    set_access_mode(para);
                    break;
                case 15:  //wm_wp_send_tmsg (3015)
                    txtTMsg.Text = Marshal.PtrToStringAnsi(m.WParam);
                    break;
                case 16:  //wm_wp_change_state (3016)
                    txtAlarm.Text = Marshal.PtrToStringAnsi(m.WParam);
                    break;
                case 3:
                    txtNote.Text = Marshal.PtrToStringAnsi(m.WParam);
                    dsh_lib.DshBeepAccept();
                    break;
                case 6:
                    txtCTime.Text = Marshal.PtrToStringAnsi(m.WParam);
                    break;
                case 4:
                    txtCount.Text = para.ToString();
                    break;
                case 20:    //"SetLoad1Button()", 20)
                    if (para == 1)
                        btnLoad1.Enabled = true;
                    else if (para == 2)
                        btnLoad2.Enabled = true;
                    else
                    {
                        btnLoad1.Enabled = false;
                        btnLoad2.Enabled = false;
                    }
                    break;
                case 21:    //"SetLoadEndButton()", 21)
                    btnLoadEnd.Enabled = true;
                    break;
                case 22:    //"SetVerifyIdButton()", 22)
                    btnVerifyId.Enabled = true;
                    break;
                case 23:    //"SetOpenFoupButton()", 23)
                    btnOpenFoup.Enabled = true;
                    break;
                case 24:    //"SetSlotMapButton()", 24)
                    btnSlotMap.Enabled = true;
                    break;
                case 25:    // "SetProcStartButton()", 25)
                    btnProcStart.Enabled = true;
                    break;
                case 26:    //"SetProcEndButton()", 26)
                    btnProcEnd.Enabled = true;
                    break;
                case 27:    //"SetCloseFoupButton()", 27)
                    btnCloseFoup.Enabled = true;
                    break;
                case 28:    //"SetUnloadButton()", 28)
                    btnUnload.Enabled = true;
                    break;
                case 29:    //"DisableAllButton()", 29)
                    disable_all_btn();
                    break;
                case 30:    //"ChangePort(long ptn, string str)", 30
                    ptn = (int)m.LParam;
                    txtPt1.Text = "";
                    txtPt2.Text = "";
                    if (ptn == 1) txtPt1.Text = Marshal.PtrToStringAnsi(m.WParam);
                    else if (ptn == 2) txtPt2.Text = Marshal.PtrToStringAnsi(m.WParam);
                    break;
                case 31:    //"ChangeDock(long ptn, string str)", 31
                    ptn = (int)m.LParam;
                    txtDock1.Text = "";
                    txtDock2.Text = "";
                    if (ptn == 1) txtDock1.Text = Marshal.PtrToStringAnsi(m.WParam);
                    else if (ptn == 2) txtDock2.Text = Marshal.PtrToStringAnsi(m.WParam);
                    break;
                case 32:    //"ChangeWork(string str)", 32
                    txtWork.Text = Marshal.PtrToStringAnsi(m.WParam);
                    break;
            }
            base.WndProc(ref m);
        }

        //--- Load Port Controls -------------------------------------------------
        private void disable_all_btn()
        {
            btnLoad1.Enabled = false;
            btnLoad2.Enabled = false;
            btnLoadEnd.Enabled = false;
            btnVerifyId.Enabled = false;
            btnOpenFoup.Enabled = false;
            btnSlotMap.Enabled = false;
            btnProcStart.Enabled = false;
            btnProcEnd.Enabled = false;
            btnCloseFoup.Enabled = false;
            btnUnload.Enabled = false;
        }

        //--- EQ セットアップ -------------------------------------------------
        private void set_control_mode(int mode)
        {
            switch (mode)
            {
                case 0:  //offline
                    btnOnline.Enabled = true;
                    btnOffline.Enabled = false;
                    btnLocal.Enabled = false;
                    btnRemote.Enabled = false;
                    txtControl.Text = "OFFLINE";
                    txtAcc.Text = " -- ";
                    break;
                case 1:
                    btnOnline.Enabled = false;
                    btnOffline.Enabled = true;
                    btnLocal.Enabled = false;
                    btnRemote.Enabled = true;
                    txtControl.Text = "ONLINE, LOCAL";
                    break;
                case 2:
                    btnOnline.Enabled = false;
                    btnOffline.Enabled = true;
                    btnLocal.Enabled = true;
                    btnRemote.Enabled = false;
                    txtControl.Text = "ONLINE, REMOTE";
                    break;
            }
        }

        private void set_access_mode(int mode)
        {
            switch (mode)
            {
                case 0:  //manual
                    btnAuto.Enabled = true;
                    btnManual.Enabled = false;
                    txtAcc.Text = "MANUAL";
                    break;
                case 1:
                    btnAuto.Enabled = false;
                    btnManual.Enabled = true;
                    txtAcc.Text = "AUTO";
                    break;
            }
        }

        // SV ControlState (8194) の変更
        private void set_control_sv(DshSV sv, int mode)
        {
            int ei = sv.set_value(mode);
            if (ei < 0)
                OutLog("  !! SV_ControlState change fail. ei=" + ei.ToString());
            sv.Dispose();
            WinAPI.SendMessage(this.Handle, wm_msg.WM_control, mode, 0);
        }

        private void btnOnline_Click(object sender, EventArgs e)
        {
            int mode = 1;
            DshWpInfo.set_control_mode(mode);
            //change SV
            set_control_sv(new DshSV(eqid, 8194), mode);

            // 状態変化を通知する
            //Send S1,F17
            DshS1F17Send s17send = new DshS1F17Send(eqid);
            int ei = s17send.send_s1f17(ref onlack, cback_s1f17, 117);
            DshLog.log("  s1f17_send() ei = " + ei.ToString() + "\n");
        }

        private static PrilavelCallback.callback_s1f17 cback_s1f17 = new PrilavelCallback.callback_s1f17(callback_s1f17);
        private static int onlack;
        private static int callback_s1f17(int eqid, int end_status, ref int onlack, uint upara)
        {
            DshLog.log("  ! s1f17_send callback  end_status = " + end_status.ToString() + "\n");
            DshLog.log("    onlack = " + onlack.ToString() + "\n");
            return 0;
        }

        public void change_control(int mode)
        {
            DshWpInfo.set_control_mode(mode);
            set_control_sv(new DshSV(eqid, 8194), mode);
        }

        private void btnOffline_Click(object sender, EventArgs e)
        {
            int mode = 0;
            DshWpInfo.set_control_mode(mode);
            //change SV
            set_control_sv(new DshSV(eqid, 8194), mode);

            // 状態変化を通知する
            //Send S1,F15
            DshS1F15Send s15send = new DshS1F15Send(eqid);
            int ei = s15send.send_s1f15(ref oflack, cback_s1f15, 115);
            DshLog.log("  s1f15_send() ei = " + ei.ToString() + "\n");
        }

        private static PrilavelCallback.callback_s1f15 cback_s1f15 = new PrilavelCallback.callback_s1f15(callback_s1f15);
        private static int oflack;
        private static int callback_s1f15(int eqid, int end_status, ref int oflack, uint upara)
        {
            DshLog.log("  ! send_s1f15 callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    oflack = " + oflack.ToString() + "\n");
            return 0;
        }

        // SV Access1Mode (8221), Access2Mode (8222) の変更
        private void change_access(int mode)
        {
            DshWpInfo.set_access_mode(mode);
            //change SV
            DshSV sv = new DshSV(eqid, 8221);
            int ei = sv.set_value(mode);
            if (ei < 0)
                OutLog("  !! SV_Access1Mode change fail. ei=" + ei.ToString());
            sv.set_id(8222);
            ei = sv.set_value(mode);
            if (ei < 0)
                OutLog("  !! SV_Access2Mode change fail. ei=" + ei.ToString());
            sv.Dispose();
            WinAPI.SendMessage(this.Handle, wm_msg.WM_access, mode, 0);
            send_s3f27();
        }

        private void btnAuto_Click(object sender, EventArgs e)
        {
            change_access(1);   // 0:MANUAL,  1:AUTO
        }

        private void btnManual_Click(object sender, EventArgs e)
        {
            change_access(0);
        }

        private void send_s3f27()
        {
            //Send S3,F27
            PrilavelPortAccess acc = new PrilavelPortAccess(eqid, DshWpInfo.get_access_mode());
            acc.add_port(1);    //AccP1
            acc.add_port(2);    //AccP2

            einfoa = new DshPortAccessRsp();
            PrilavelS3F27Send s27send = new PrilavelS3F27Send(eqid, ref acc);
            int ei = s27send.send_s3f27(ref einfoa, cback_s3f27, 327);
            OutLog("  s3f27_send() ei = " + ei.ToString());
        }

        private static PrilavelCallback.callback_s3f27 cback_s3f27 = new PrilavelCallback.callback_s3f27(callback_s3f27);
        private static DshPortAccessRsp einfoa;
        private static int callback_s3f27(int eqid, int end_status, ref DshPortAccessRsp einfo, uint upara)
        {
            DshLog.log("  ! send_s3f27 callback end_status = " + end_status.ToString() + "\r\n");
            if (end_status == 0)
                OutLog("   caack = " + einfo.caack.ToString() + "\r\n");
            einfo.Dispose();
            return 0;
        }
    }
}
