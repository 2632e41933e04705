/*
 * Builds an S2F41 remote command from the chosen command name, carrier id and parameter name, and
 * sends it for one equipment id. Load fills the carrier id list from DshCar. btnSend refuses to
 * send when no carrier is registered; otherwise it rebuilds cmd_info, logs it and sends it. In
 * send mode 0 the static callback receives the response, shows it when end_status is 0 and
 * disposes it; in other modes send_wait returns the response directly. Closing releases this
 * form's slot in the main form's tables.
 */
using System;
using System.Windows.Forms;

using ObdeLia;
using DshDgvLib;

namespace PrinoRix {
    public partial class formS2F41 : Form {
        /// <summary>
        /// Upper bound passed to get_id_list and the size of both id arrays.
        /// </summary>
        private const int MAX_ID = 256;
        // eqpt id
        public int eqid = 0;
        private int carid_count;
        private String[] carid_list = new String[MAX_ID];
        private String[] carname_list = new String[MAX_ID];
        // S2F41 message send class
        private PrilavelRCmdRsp rsp_info;
        private PrilavelRCmd cmd_info;
        // callback
        static PrilavelCallback.callback_s2f41 cback_s2f41 = new PrilavelCallback.callback_s2f41(callback_s2f41);

        //
        public formS2F41() {
            InitializeComponent();
        }
        //
        private void formS2F41_Load(object sender, EventArgs e) {
            this.Top = 0;
            this.Left = formMain.fm.Left + formMain.fm.Width;
            //
            cbCmd.SelectedIndex = 0;
            //
            DshCar carinfo = new DshCar(eqid);
            // get_id_list returns how many ids it wrote; carid_count gates btnSend, so 0 blocks
            // sending.
            carid_count = carinfo.get_id_list(carid_list, carname_list, MAX_ID);
            cbCarid.Items.Clear();
            // With no carriers the combo shows the placeholder "----" and has no selection.
            cbCarid.Text = "----";
            if (carid_count > 0) {
                for (int i = 0; i < carid_count; i++) {
                    cbCarid.Items.Add(carid_list[i]);
                }
                cbCarid.SelectedIndex = 0;
            }
            cbPara.SelectedIndex = 0;
        }
        //
        private void formS2F41_FormClosing(object sender, FormClosingEventArgs e) {
            formid.fS2F41[eqid] = null;
            formMain.fm.btnS2F41.Enabled = true;
            // Clears formid.fS2F41[eqid], re-enables the main form's button and resets form id 23
            // for eqid.
            class_form_info.reset_form_info(eqid, 23);  // FORM_ID_S2F41
        }
        //
        private void btnQuit_Click(object sender, EventArgs e) {
            Close();
        }

        // log
        static void OutLog(string str) {
            // Every logged line is followed by the main form's CrLf.
            DshLog.log(str);
            formMain.fm.CrLf();
        }
        //
        private void btnSend_Click(object sender, EventArgs e) {
            if(carid_count < 1) {
                MessageBox.Show("!! ｷｬﾘｱが登録されていません。", "No Carrier ID",
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            // command send setting
            setup_cmd_info();
            //
            PrilavelS2F41Send s2f41 = new PrilavelS2F41Send(eqid, ref cmd_info);
            // msg
            disp_rc_info.disp_DshRCmd(ref cmd_info);
            //
            rsp_info = new PrilavelRCmdRsp();
            int ei;
            // rsp_info is new for each send; in mode 0 the callback disposes it, and in the wait
            // branch it is disposed here after display.
            if (formMain.fm.get_send_mode() == 0) {
                // thread send
                ei = s2f41.send_s2f41(ref rsp_info, cback_s2f41, 241);
                OutLog("  s2f41_info.sends2f41() ei = " + ei);
            }
            else {
                // single send with wait return
                ei = s2f41.send_wait(ref rsp_info);
                OutLog("  S2F41 send_wait() ei = " + ei);
                if (ei == 0) {
                    disp_rc_info.disp_DshRCmdRsp(ref rsp_info);
                    rsp_info.Dispose();
                }
            }
        }
        static int callback_s2f41(int eqid, int end_status, ref PrilavelRCmdRsp rspinfo, uint upara) {
            DshLog.log("  ! s2f41_info.send_S2f41 end_status = " + end_status + "\r\n");
            if (end_status == 0) {
                disp_rc_info.disp_DshRCmdRsp(ref rspinfo);
            }
            // rspinfo is disposed whatever end_status is.
            rspinfo.Dispose();
            return (0);
        }
        //
        private void setup_cmd_info() {
            //
            int i = 0;
            // cmd_info is rebuilt on each send; cbCarid.Text and cbPara.Text are read as typed, so
            // a value not in the list is sent too.
            cmd_info = new PrilavelRCmd(eqid, cbCmd.Text);
            //
            String str1 = cbCarid.Text;
            cmd_info.add_para("CARRIERID", str1);
            i++;
            cmd_info.add_para("PPNAME", cbPara.Text);
            i++;
            //
            cmd_info.add_para("LIST1", 0, 2, System.IntPtr.Zero);
            // i is now 2, the number of parameters added before LIST1, and names the entry the two
            // sub-parameters go to.
            cmd_info.add_sub_para(i, "A12345");
            cmd_info.add_sub_para(i, "X12345");
        }
    }
}
