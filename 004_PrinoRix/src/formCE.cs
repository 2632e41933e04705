using System;
using System.Security.Permissions;
using System.Threading;
using System.Windows.Forms;
using ObdeLia;

namespace PrinoRix
{
    public partial class formCE : Form
    {
        public int eqid;                                // 機器番号
        private formMain fm;                            // 親Formクラス
        private int id_count;                           // id_list数
        private const int MAX_ID = 1024;                // id_listの最大数
        private uint[] id_list = new uint[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        private DshCE obj_info;
        /// <summary>
        /// Shared by every formCE, so the static callbacks and the worker thread post to the most
        /// recently loaded form.
        /// </summary>
        private static IntPtr h_ce;

        private int rpid_count = 0;
        private uint[] rpid_list = new uint[MAX_ID];
        private string[] rpname_list = new string[MAX_ID];
        public uint next_ceid;                          // RCMDで参照される次のCEID
        public string next_ce_name;                     // RCMDで参照される名前
        private int erack = 0;                          // s2f37用受信データ
        private PrilavelS2F37Send s2f37_info;
        private PrilavelCeContent rspinfo;              // S6F15の応答
        private int set_flag = 0;                       // s2f35 ThreadCheck
        private int ce_count = 0;                       // s2f35 設定するCEID数
        private int c_count = 0;                        // s2f35 設定済みCEID数
        private int rp_count;                           // s2f35 設定するRPID(Link)数
        private int r_count = 0;                        // s2f35 設定済みRPID数
        private int lrack = 0;
        private PrilavelS2F35Send s2f35_info;

        private static PrilavelCallback.callback_s2f37 cback_s2f37 = new PrilavelCallback.callback_s2f37(callback_S2F37);
        private static PrilavelCallback.callback_s6f15 cback_s6f15 = new PrilavelCallback.callback_s6f15(callback_S6F15);
        private static PrilavelCallback.callback_s2f35 cback_s2f35 = new PrilavelCallback.callback_s2f35(callback_S2F35);
        private static PrilavelCallback.callback_s6f11 cback_s6f11 = new PrilavelCallback.callback_s6f11(callback_NotifyEvent);

        private static int s6f11_loop_flag = 0;         // s6f11連続送信中 1:yes
        private static int s6f11_end_flag = 0;          // s6f11完了 0:not-end, 1:end
        private static int s6f11_count = 0;             // s6f11回数

        private formDgv f_dgv = null;

        public formCE()
        {
            InitializeComponent();
        }

        // ------------------------------------------------------------
        // 初期化
        // ------------------------------------------------------------
        private void formCE_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;
            this.Top = 0;
            this.Left = fm.Left + fm.Width;
            h_ce = this.Handle;
            if (fm.ck_equip())
            {
                btnS2F35.Enabled = false;
                btnS2F37.Enabled = false;
                btnS6F15.Enabled = false;
                gbS2F35.Enabled = false;
                labS6F15.Enabled = false;
                cbFixed.SelectedIndex = 0;
                cbInterval.SelectedIndex = 3;
                txtLimit.Text = "0";
            }
            else                // Host
            {
                gbS6F11.Enabled = false;
            }
            cbOnOff.SelectedIndex = 1;                  // ON(1)
            cbOrder.SelectedIndex = 0;
            obj_info = new DshCE(eqid, 0);
            setup_list();
            //  S2F37
            cbTarget.SelectedIndex = 0;
            //  S2F35
            cbOrderP.SelectedIndex = 0;
            s2f35_info = new PrilavelS2F35Send(eqid);
        }

        private void formCE_FormClosing(object sender, FormClosingEventArgs e)
        {
            timer1.Enabled = false;
            formid.fCE[eqid] = null;
            fm.btnCe.Enabled = true;

            post_closing();
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        // -----------------------------------------------------------------------
        // id_listのセットアップ
        // -----------------------------------------------------------------------
        private void setup_list()
        {
            id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);
            cbId.Items.Clear();
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(name_list[i]);
                }
                cbId.SelectedIndex = 0;
            }
            //  リンクRPIDリスト取得
            DshReport r = new DshReport(eqid, 0);
            rpid_count = r.get_id_list(rpid_list, rpname_list, MAX_ID);
            cbRpId.Items.Clear();
            if (rpid_count > 0)
            {
                for (int i = 0; i < rpid_count; i++)
                {
                    cbRpId.Items.Add(rpname_list[i]);
                }
                cbRpId.SelectedIndex = 0;
            }
            else
            {
                cbRpId.Text = "";
            }
        }

        // -----------------------------------------------------------------------
        // ceidの取得 obj_info set
        // -----------------------------------------------------------------------
        private uint get_id()
        {
            uint ceid = id_list[cbId.SelectedIndex];
            obj_info.set_ceid(ceid);
            if (obj_info.valid == false)
            {
                OutLog("!! ceid invalid");
            }
            else
            {
                OutLog("** ceid = " + ceid.ToString() + " " + name_list[cbId.SelectedIndex]);
            }
            return ceid;
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            OutLog("----- CEID List -----");
            uint ceid = get_id();
            int cid = obj_info.get_id_list(id_list, name_list, MAX_ID);
            for (int i = 0; i < cid; i++)
            {
                OutLog("   " + DshLib.LeftPad(i.ToString(), 3) + ". = " + DshLib.LeftPad(id_list[i].ToString(), 5) + " " + name_list[i] + "\n");
            }
        }

        private void btnName_Click(object sender, EventArgs e)
        {
            uint ceid = get_id();
            OutLog("    name = " + Convert.ToString(obj_info.name));
        }

        private void btnSetEnable_Click(object sender, EventArgs e)
        {
            OutLog("----- ceed set (on/off) -----");
            uint ceid = get_id();
            bool enabled = (cbOnOff.SelectedIndex == 0) ? false : true;
            obj_info.set_enabled(enabled);
            if (enabled == true) OutLog("    ON");
            else OutLog("    OFF");
        }

        private void btnGetEnabled_Click(object sender, EventArgs e)
        {
            OutLog("----- ceed get (on/off) -----");
            uint ceid = get_id();
            string onoff;
            if (obj_info.enabled == true) onoff = "    ON";
            else onoff = "    OFF";
            OutLog(onoff);
        }

        private void btnGetRpid_Click(object sender, EventArgs e)
        {
            OutLog("----- Link RPID -----");
            int order = cbOrder.SelectedIndex;
            uint ceid = get_id();

            if (order >= obj_info.rp_count)
            {
                OutLog("  !! order " + order.ToString() + " - rpid not exists");
            }
            else
            {
                OutLog("  order-" + order.ToString() + " rpid = " + DshLib.LeftPad(obj_info.rpid_list[order].ToString(), 5) + " " + obj_info.rpname_list[order]);
            }
        }

        private void getAllRpid_Click(object sender, EventArgs e)
        {
            OutLog("----- All Link RPID -----");
            uint ceid = get_id();
            OutLog("   rpcount = " + obj_info.rp_count.ToString());
            for (int i = 0; i < obj_info.rp_count; i++)
            {
                OutLog("  " + i.ToString() + ".  rpid=" + DshLib.LeftPad(obj_info.rpid_list[i].ToString(), 5) + " " + obj_info.rpname_list[i]);
            }
        }

        private void btnCount_Click(object sender, EventArgs e)
        {
            uint ceid = get_id();
            OutLog("  rp_count = " + obj_info.rp_count.ToString());
        }

        //------------------------------------------------------------------------
        // ceコンテント取得
        //------------------------------------------------------------------------
        private void btnGetContent_Click(object sender, EventArgs e)
        {
            uint ceid = get_id();

            PrilavelCeContent ce_content = new PrilavelCeContent();
            int ei = obj_info.get_content(ref ce_content);
            OutLog("  get_content() ei=" + ei.ToString());
            if (ei == 0)
            {
                disp_ce_info.disp_DshCeContent(eqid, ref ce_content);
            }

            ce_content.Dispose();
        }

        // ------------------------------------------------------------
        // ＣＥイベントレポート有効/無効要求
        // ------------------------------------------------------------
        private void btnS2F37_Click(object sender, EventArgs e)
        {
            int ceid_flag = (cbTarget.SelectedIndex == 0) ? 1 : 0;   // 0=個別, 1=全部
            s2f37_info = new PrilavelS2F37Send(eqid);
            if (ceid_flag > 0)
            {
                uint ceid = id_list[cbId.SelectedIndex];
                s2f37_info.add_ceid(ceid);
            }
            int ceed = cbOnOff.SelectedIndex;
            if (fm.get_send_mode() == 0)
            {
                int ei = s2f37_info.send(ceed, ref erack, cback_s2f37, 237);
            }
            else
            {
                int ei = s2f37_info.send_wait(ceed, ref erack);
                OutLog("  S2F37 send_wait() ei=" + ei.ToString());
                if (ei == 0)
                {
                    OutLog("    erack = " + erack.ToString());
                }
            }
        }

        private static int callback_S2F37(int eqid, int end_status, ref int erack, uint upara)
        {
            DshLog.log("  ! send_class send_S2F37 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");
            if (end_status == 0)
            {
                DshLog.log("    erack   = " + erack.ToString());
            }
            return 0;
        }

        // ------------------------------------------------------------
        // ceコンテント取得要求 s6f15
        // ------------------------------------------------------------
        private void btnS6F15_Click(object sender, EventArgs e)
        {
            // Kept in a field because the callback path disposes it.
            rspinfo = new PrilavelCeContent(eqid);
            PrilavelS6F15Send s6f15_info = new PrilavelS6F15Send(eqid);
            uint ceid = id_list[cbId.SelectedIndex];
            if (fm.get_send_mode() == 0)
            {
                int ei = s6f15_info.send(ceid, ref rspinfo, cback_s6f15, 615);
            }
            else
            {
                int ei = s6f15_info.send_wait(ceid, ref rspinfo);
                OutLog("  S6F15 send_wait() ei = " + ei.ToString());
                if (ei == 0)
                {
                    disp_ce_info.disp_DshCeContent(eqid, ref rspinfo);
                }
            }
            s6f15_info.Dispose();
        }

        private static int callback_S6F15(int eqid, int end_status, ref PrilavelCeContent rspinfo, uint upara)
        {
            DshLog.log("  ! send_class send_S6F15 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");
            if (end_status == 0)
            {
                disp_ce_info.disp_DshCeContent(eqid, ref rspinfo);
            }
            rspinfo.Dispose();
            return 0;
        }

        // ------------------------------------------------------------
        // ceid Link Event Report ( s2f35 )
        // ------------------------------------------------------------
        /// <summary>
        /// S2F35 building steps through set_flag: 1 = CE count set, link init expected; 2 = RPIDs of
        /// the current CE being added; 3 = everything set, sending allowed.
        /// </summary>
        private void btnInit_Click(object sender, EventArgs e)
        {
            ce_count = Convert.ToInt32(txtCount.Text);
            s2f35_info = new PrilavelS2F35Send(eqid);
            set_flag = 1;
            c_count = 0;
            r_count = 0;
            cbOrderP.SelectedIndex = 0;
        }

        //   リンクするRPID数を送信
        private void btnInitLink_Click(object sender, EventArgs e)
        {
            if (set_flag != 1)
            {
                OutLog(" !! do ceid list reset");
                return;
            }

            rp_count = Convert.ToInt32(txtRpidCount.Text);
            uint ceid = id_list[cbId.SelectedIndex];
            s2f35_info.add_ceid(ceid);
            // ここでは、RP数が0の場合チェックしない
            if (rp_count == 0)
            {
                r_count = 0;
                s2f35_info.list[c_count].count = 0;
                set_flag = 3;
            }
            else
            {
                set_flag = 2;
            }

            r_count = 0;
            cbOrderP.SelectedIndex = 0;              // set_rp_linkの0から
            lstRpid.Items.Clear();
        }

        //   RPID追加
        private void btnAddRpid_Click(object sender, EventArgs e)
        {
            if (set_flag != 2)
            {
                OutLog("  !! do Link init");
                return;
            }

            uint rpid = rpid_list[cbRpId.SelectedIndex];
            s2f35_info.add_rpid(c_count, rpid);
            lstRpid.Items.Add(cbRpId.Text);

            r_count = r_count + 1;
            if (r_count >= rp_count)
            {
                c_count = c_count + 1;
                if (c_count >= ce_count)
                {
                    set_flag = 3;        // complete
                }
                else                    // next ceid
                {
                    r_count = 0;
                    cbOrderP.SelectedIndex = 0;
                    set_flag = 1;        // start ceid
                }
            }
            else
            {
                cbOrderP.SelectedIndex = r_count;
            }
        }

        // ------------------------------------------------------------
        // ＣＥイベントレポートリンク要求
        // ------------------------------------------------------------
        private void btnS2F35_Click(object sender, EventArgs e)
        {
            if (set_flag != 3)
            {
                OutLog("  !! not set all yet");
                return;
            }

            int ei;
            if (fm.get_send_mode() == 0)
            {
                ei = s2f35_info.send(ref lrack, cback_s2f35, 235);
                OutLog("  send_class.send_S2F35() ei = " + ei.ToString());
            }
            else
            {
                ei = s2f35_info.send_wait(ref lrack);
                OutLog("  S2F35 send_wait() ei = " + ei.ToString());
                OutLog("    lrack = " + lrack.ToString());
            }
            // The local CE links are updated only after a successful send.
            if (ei == 0)
            {
                DshCE ce_obj = new DshCE(eqid, s2f35_info.list[0].ceid);
                for (int i = 0; i < s2f35_info.count; i++)
                {
                    ce_obj.ceid = s2f35_info.list[i].ceid;
                    int[] r_list = new int[s2f35_info.list[i].count];
                    for (int k = 0; k < s2f35_info.list[i].count; k++)
                    {
                        r_list[k] = (int)s2f35_info.list[i].rp_list[k];
                    }
                    ei = ce_obj.set_ce_link(s2f35_info.list[i].count, r_list);
                    OutLog("  ce_obj.set_rp_link() ei=" + ei.ToString());
                }
            }
        }

        private static int callback_S2F35(int eqid, int end_status, ref int lrack, uint upara)
        {
            DshLog.log("  ! send_class send_S2F35 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log("    upara = " + upara.ToString() + "\n");
            if (end_status == 0)
            {
                DshLog.log("    lrack   = " + lrack.ToString());
            }
            return 0;
        }

        // ------------------------------------------------------------
        // ceid全リンクイベント送信 s2f35
        // ------------------------------------------------------------
        private void btnS2F35AllSend_Click(object sender, EventArgs e)
        {
            s2f35_info = new PrilavelS2F35Send(eqid);
            DshCE ce_obj;
            for (int i = 0; i < id_count; i++)
            {
                s2f35_info.add_ceid(id_list[i]);
                ce_obj = new DshCE(eqid, id_list[i]);
                for (int j = 0; j < ce_obj.rp_count; j++)
                {
                    s2f35_info.add_rpid(i, ce_obj.rpid_list[j]);
                }
            }

            int ei;
            if (fm.get_send_mode() == 0)
            {
                ei = s2f35_info.send(ref lrack, cback_s2f35, 235);
                OutLog("  send_class.send_S2F35() ei = " + ei.ToString());
            }
            else
            {
                ei = s2f35_info.send_wait(ref lrack);
                OutLog("  S2F35 send_wait() ei = " + ei.ToString());
                OutLog("    lrack = " + lrack.ToString());
            }
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            setup_list();
        }

        // ------------------------------------------------------------
        // イベント通知テスト s6f11
        // ------------------------------------------------------------
        private void btnNEvent_Click(object sender, EventArgs e)
        {
            uint ceid = id_list[cbId.SelectedIndex];
            // Mode 1 runs the blocking send_wait on its own thread so the form stays responsive.
            if (fm.get_send_mode() == 1)              // 0:future 1:sync
            {
                Thread EventThread = new Thread(s6f11_thread);
                EventThread.Start(ceid);
            }
            else
            {
                DshS6F11Send s6f11_info = new DshS6F11Send(eqid, ceid);
                int ei = s6f11_info.send(cback_s6f11, 611);
                OutLog("  send_s6f11() ceid  = " + ceid.ToString() + "  " + name_list[cbId.SelectedIndex]);
                OutLog("    ei = " + ei.ToString());
            }
        }

        // GEM_S6F11_EVENT_REPORTのスレッド呼び出し
        private void s6f11_thread(object para)
        {
            uint ceid = (uint)para;
            DshCE ce_obj = new DshCE(eqid, ceid);
            DshS6F11Send s6f11_info = new DshS6F11Send(eqid, ceid);
            int ei = s6f11_info.send_wait(ceid);
            OutLog("  S6F11 send_wait() ceid =" + ceid.ToString() + "  " + ce_obj.name);
            OutLog("    ei = " + ei.ToString());

            if (ei == 0)
            {
                s6f11_count = s6f11_count + 1;
                // WndProc writes txtS6F11Count on the form's own thread.
                dsh_lib.SendMessage(h_ce, 3005, 0, 0);

                if (formMain.fm.get_ce_disp_mode() == 1)      // 0:イベント通知なし 1:情報を出力
                {
                    PrilavelCeContent ce_content = new PrilavelCeContent();
                    ei = ce_obj.get_content(ref ce_content);
                    if (ei == 0)
                    {
                        disp_ce_info.disp_DshCeContent(eqid, ref ce_content);
                    }
                }
            }

            s6f11_end_flag = 1;      // end flag

            ce_obj.Dispose();
            s6f11_info.Dispose();
        }

        // callback GEM_S6F11_EVENT_REPORT
        private static int callback_NotifyEvent(int eqid, int end_status, uint ceid, uint upara)
        {
            DshLog.log("  ! GemNotifyEventCallback() end_status = " + end_status.ToString() + "\n");
            DshCE ce_obj = new DshCE(eqid);
            ce_obj.ceid = ceid;
            DshLog.log("    ceid = " + ceid.ToString() + "  " + ce_obj.name + "\n");

            if (end_status == 0)
            {
                s6f11_count = s6f11_count + 1;
                dsh_lib.SendMessage(h_ce, 3005, 0, 0);

                if (formMain.fm.get_ce_disp_mode() == 1)    // 0:イベント通知なし 1:情報を出力
                {
                    PrilavelCeContent ce_content = new PrilavelCeContent();
                    int ei = ce_obj.get_content(ref ce_content);
                    if (ei == 0)
                    {
                        disp_ce_info.disp_DshCeContent(eqid, ref ce_content);
                    }
                }
            }

            // Set even on failure, so the timer loop is never left waiting.
            s6f11_end_flag = 1;      // end flag

            DshLog.log("\n");
            ce_obj.Dispose();    // リソース解放

            return 0;
        }

        private void btnContS6F11_Click(object sender, EventArgs e)
        {
            if (s6f11_loop_flag == 1)     // 送信中なら 停止
            {
                timer1.Enabled = false;
                s6f11_loop_flag = 0;
                btnContS6F11.Text = "連続送信開始";
            }
            else                          // 停止中なら開始
            {
                s6f11_count = 0;
                txtS6F11Count.Text = s6f11_count.ToString();
                btnContS6F11.Text = "連続送信停止";
                s6f11_loop_flag = 1;
                s6f11_end_flag = 1;
                int interval = Convert.ToInt32(cbInterval.Text.Trim());
                timer1.Interval = interval;
                timer1.Enabled = true;
            }
        }

        // ------------------------------------------------------------------------------
        //   イベントレポート連続送信中
        // ------------------------------------------------------------------------------
        private void timer1_Tick(object sender, EventArgs e)
        {
            // Only one S6F11 is outstanding at a time.
            if (s6f11_end_flag != 1) return;    // lock
            if (s6f11_loop_flag != 1) return;   // lock
            s6f11_end_flag = 0;                 // lock

            // ceid自動送り
            if (cbId.SelectedIndex >= id_count - 1)
            {
                cbId.SelectedIndex = 0;
            }
            else
            {
                if (cbFixed.SelectedIndex == 0) cbId.SelectedIndex = cbId.SelectedIndex + 1;
            }
            // 回数チェック 0:無制限
            int limit = Convert.ToInt32(txtLimit.Text.Trim());
            if (limit > 0)
            {
                if (limit == s6f11_count)
                {
                    btnContS6F11_Click(sender, e);
                    return;
                }
            }

            // イベントレポート送信
            btnNEvent_Click(sender, e);
        }

        [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            switch (m.Msg)
            {
                case 3006:        // select next ceid
                    bump_ceid_index();
                    next_ceid = id_list[this.cbId.SelectedIndex];
                    next_ce_name = name_list[this.cbId.SelectedIndex];
                    break;
                case 3005:        // s6f11回数表示更新
                    txtS6F11Count.Text = s6f11_count.ToString();
                    break;
                case 3009:        // formDgv 終了
                    btnShowDgv.Enabled = true;
                    f_dgv = null;
                    break;
            }
            base.WndProc(ref m);
        }

        public void bump_ceid_index()
        {
            if (this.cbId.SelectedIndex < (id_count - 1))
            {
                this.cbId.SelectedIndex = this.cbId.SelectedIndex + 1;
            }
            else
            {
                this.cbId.SelectedIndex = 0;
            }
        }

        private void btnShowDgv_Click(object sender, EventArgs e)
        {
            f_dgv = new formDgv();
            f_dgv.f_caller = this;
            f_dgv.set_XDGV(4);
            btnShowDgv.Enabled = false;
            f_dgv.Show();
        }

        private void post_closing()
        {
            if (f_dgv != null) f_dgv.close_flag = 1;    // formDgv終了フラグ設定
        }
    }
}
