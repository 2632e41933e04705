using System;
using System.Security.Permissions;
using System.Windows.Forms;
using ObdeLia;

namespace PrinoRix
{
    /// <summary>
    /// Alarms (AL) of one equipment: alarm attributes, S5F1 notify on the equipment side, S5F3 and
    /// S5F5 on the host side.
    /// </summary>
    public partial class formAL : Form
    {
        public int eqid;
        private formMain fm;
        private const int MAX_ID = 1024;
        private uint[] id_list = new uint[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        private int id_count;
        private DshAlarm al_class;
        private static IntPtr h_al;

        private PrilavelS5F5Send s5f5_info;      // 要求ALIDリスト
        private static int ackc5 = 0;
        private static PrilavelAlarmList al_list;

        private static PrilavelCallback.callback_s5f1 cback_s5f1 = new PrilavelCallback.callback_s5f1(callback_S5F1);
        private static PrilavelCallback.callback_s5f3 cback_s5f3 = new PrilavelCallback.callback_s5f3(callback_S5F3);
        private static PrilavelCallback.callback_s5f5 cback_s5f5 = new PrilavelCallback.callback_s5f5(callback_S5F5);

        private static int s5f1_loop_flag = 0;      // s5f1連続送信中 1:yes
        private static int s5f1_end_flag = 0;       // s5f1完了 0:not-end, 1:end
        private static int s5f1_count = 0;          // s5f1回数

        private formDgv f_dgv = null;

        public formAL()
        {
            InitializeComponent();
        }

        private void formAL_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;
            this.Top = 0;
            this.Left = fm.Left + fm.Width;
            h_al = this.Handle;
            if (fm.ck_equip())
            {
                gbS5F3.Enabled = false;
                gbS5F5.Enabled = false;
            }
            else                // Host
            {
                gbS5F1.Enabled = false;
            }
            cbOnOff.SelectedIndex = 1;
            cbAlFlag.SelectedIndex = 1;
            cbTarget.SelectedIndex = 0;

            al_class = new DshAlarm(eqid);
            s5f5_info = new PrilavelS5F5Send(eqid);
            id_count = al_class.get_id_list(id_list, name_list, MAX_ID);
            cbId.Items.Clear();
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(name_list[i]);
                }
                cbId.SelectedIndex = 0;
            }
        }

        private void formAL_FormClosing(object sender, FormClosingEventArgs e)
        {
            timer1.Enabled = false;
            s5f1_loop_flag = 0;
            formid.fAL[eqid] = null;
            fm.btnAl.Enabled = true;
            if (f_dgv != null) f_dgv.close_flag = 1;    // formDgv終了フラグ設定
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        private uint get_id()
        {
            uint alid = id_list[cbId.SelectedIndex];
            if (al_class.set_alid(alid) < 0)
            {
                OutLog("!! alid invalid");
            }
            else
            {
                OutLog("** alid = " + alid.ToString() + " " + name_list[cbId.SelectedIndex]);
            }
            return alid;
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            OutLog("----- ALID List -----");
            int count = al_class.get_id_list(id_list, name_list, MAX_ID);
            for (int i = 0; i < count; i++)
            {
                OutLog("   " + DshLib.LeftPad(i.ToString(), 3) + ". = " + DshLib.LeftPad(id_list[i].ToString(), 5) + " " + name_list[i] + "\n");
            }
        }

        private void btnName_Click(object sender, EventArgs e)
        {
            get_id();
            OutLog("    name = " + al_class.name);
        }

        private void btnAlcd_Click(object sender, EventArgs e)
        {
            get_id();
            OutLog("    alcd = 0x" + al_class.alcd.ToString("x2"));
        }

        private void btnAltx_Click(object sender, EventArgs e)
        {
            get_id();
            OutLog("    altx = " + al_class.altx);
        }

        private void btnSetEnable_Click(object sender, EventArgs e)
        {
            OutLog("----- aled set (on/off) -----");
            get_id();
            bool enabled = (cbOnOff.SelectedIndex == 0) ? false : true;
            int ei = al_class.set_enabled(enabled);
            OutLog("    " + (enabled ? "有効" : "無効") + "  ei=" + ei.ToString());
        }

        private void btnGetEnabled_Click(object sender, EventArgs e)
        {
            OutLog("----- aled get (on/off) -----");
            get_id();
            OutLog(al_class.enabled ? "    有効" : "    無効");
        }

        private void btnCeOn_Click(object sender, EventArgs e)
        {
            get_id();
            OutLog("    ON時 ceid = " + al_class.ceid_on.ToString());
        }

        private void btnCeOff_Click(object sender, EventArgs e)
        {
            get_id();
            OutLog("    OFF時 ceid = " + al_class.ceid_off.ToString());
        }

        // ------------------------------------------------------------
        // アラーム通知 s5f1
        // ------------------------------------------------------------
        private void btnNAlarm_Click(object sender, EventArgs e)
        {
            uint alid = id_list[cbId.SelectedIndex];
            int alflag = cbAlFlag.SelectedIndex;        // 0:復旧 1:発生
            PrilavelS5F1Send s5f1_info = new PrilavelS5F1Send(eqid, alid);
            int ei;
            if (fm.get_send_mode() == 0)
            {
                ei = s5f1_info.send(alflag, cback_s5f1, 501);
                OutLog("  send_s5f1() alid = " + alid.ToString() + "  " + name_list[cbId.SelectedIndex]);
                OutLog("    ei = " + ei.ToString());
                // No callback follows a refused send.
                if (ei != 0) s5f1_end_flag = 1;
            }
            else
            {
                ei = s5f1_info.send_wait(alid, alflag);
                OutLog("  S5F1 send_wait() alid = " + alid.ToString() + "  " + name_list[cbId.SelectedIndex]);
                OutLog("    ei = " + ei.ToString());
                if (ei == 0)
                {
                    s5f1_count = s5f1_count + 1;
                    txtS5F1Count.Text = s5f1_count.ToString();
                }
                s5f1_end_flag = 1;
            }
            s5f1_info.Dispose();
        }

        private static int callback_S5F1(int eqid, int end_status, uint alid, uint upara)
        {
            DshLog.log("  ! GemNotifyAlarmCallback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    alid = " + alid.ToString() + "\n");
            if (end_status == 0)
            {
                s5f1_count = s5f1_count + 1;
                dsh_lib.SendMessage(h_al, 3005, 0, 0);
            }
            s5f1_end_flag = 1;      // end flag
            return 0;
        }

        private void btnContS5F1_Click(object sender, EventArgs e)
        {
            if (s5f1_loop_flag == 1)      // 送信中なら 停止
            {
                timer1.Enabled = false;
                s5f1_loop_flag = 0;
                btnContS5F1.Text = "連続送信開始";
            }
            else                          // 停止中なら開始
            {
                s5f1_count = 0;
                txtS5F1Count.Text = s5f1_count.ToString();
                btnContS5F1.Text = "連続送信停止";
                s5f1_loop_flag = 1;
                s5f1_end_flag = 1;
                timer1.Interval = 100;
                timer1.Enabled = true;
            }
        }

        // ALIDを順番に送り、前回の通知が終わるまで次を送らない
        private void timer1_Tick(object sender, EventArgs e)
        {
            if (s5f1_end_flag != 1) return;     // lock
            if (s5f1_loop_flag != 1) return;    // lock
            s5f1_end_flag = 0;

            if (cbId.SelectedIndex >= id_count - 1) cbId.SelectedIndex = 0;
            else cbId.SelectedIndex = cbId.SelectedIndex + 1;

            btnNAlarm_Click(sender, e);
        }

        // ------------------------------------------------------------
        // アラーム有効/無効要求 s5f3
        // ------------------------------------------------------------
        private void btnS5F3_Click(object sender, EventArgs e)
        {
            uint alid = id_list[cbId.SelectedIndex];
            int all_flag = cbTarget.SelectedIndex;      // 0:個別 1:全ALID
            int aled = cbOnOff.SelectedIndex;
            PrilavelS5F3Send s5f3_info = new PrilavelS5F3Send(eqid);
            s5f3_info.set_info(alid, aled, all_flag);
            int ei;
            if (fm.get_send_mode() == 0)
            {
                ei = s5f3_info.send(ref ackc5, cback_s5f3, 503);
                OutLog("  send_class.send_S5F3() ei = " + ei.ToString());
            }
            else
            {
                ei = s5f3_info.send_wait(ref ackc5);
                OutLog("  S5F3 send_wait() ei = " + ei.ToString());
                if (ei == 0) OutLog("    ackc5 = " + ackc5.ToString());
            }
        }

        private static int callback_S5F3(int eqid, int end_status, ref int ackc5, uint upara)
        {
            DshLog.log("  ! send_class send_S5F3 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");
            if (end_status == 0)
            {
                DshLog.log("    ackc5 = " + ackc5.ToString() + "\n");
            }
            return 0;
        }

        // ------------------------------------------------------------
        // アラームリスト要求 s5f5
        // ------------------------------------------------------------
        private void btnReset_Click(object sender, EventArgs e)
        {
            s5f5_info.clear();
            lstAlid.Items.Clear();
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            s5f5_info.add_alid(id_list[cbId.SelectedIndex]);
            lstAlid.Items.Add(cbId.Text);
        }

        private void btnS5F5_Click(object sender, EventArgs e)
        {
            // Kept in a field because the callback path disposes it.
            al_list = new PrilavelAlarmList();
            int ei;
            if (fm.get_send_mode() == 0)
            {
                ei = s5f5_info.send(ref al_list, cback_s5f5, 505);
                OutLog("  send_class.send_S5F5() ei = " + ei.ToString());
            }
            else
            {
                ei = s5f5_info.send_wait(ref al_list);
                OutLog("  S5F5 send_wait() ei = " + ei.ToString());
                if (ei == 0) disp_alarm.disp_DshAlarmList(ref al_list);
                al_list.Dispose();
            }
        }

        private static int callback_S5F5(int eqid, int end_status, ref PrilavelAlarmList rsinfo, uint upara)
        {
            DshLog.log("  ! send_class send_S5F5 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");
            if (end_status == 0)
            {
                disp_alarm.disp_DshAlarmList(ref rsinfo);
            }
            rsinfo.Dispose();
            return 0;
        }

        [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            if (m.Msg == 3005)        // s5f1回数表示更新
            {
                txtS5F1Count.Text = s5f1_count.ToString();
            }
            else if (m.Msg == 3009)   // formDgv 終了
            {
                btnShowDgv.Enabled = true;
                f_dgv = null;
            }
            base.WndProc(ref m);
        }

        private void btnShowDgv_Click(object sender, EventArgs e)
        {
            f_dgv = new formDgv();
            f_dgv.f_caller = this;
            f_dgv.set_XDGV(formDgv.XDGV_AL);
            btnShowDgv.Enabled = false;
            f_dgv.Show();
        }
    }
}
