/*
 * Lets the user build, view and delete process-job records for one equipment id, eqid, through
 * ObdeLia.DshPrj, and send the S16F5, S16F11, S16F15, S16F17, S16F19 and S16F21 requests. Load
 * fills the PRJID, carrier, recipe and CEID combos from the ObdeLia list calls and fills the fixed
 * state, MID and command combos. After that, each button reads the current selection and either
 * acts on the shared obj_info or builds a send object. formMain.fm.get_send_mode() picks how each
 * send runs: with a static callback that logs and shows the reply, or with send_wait, where the
 * handler shows the reply itself. A timer can resend S16F11 every second, and the static go_flag
 * lets it start a new send only after the last one has finished.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace PrinoRix {
    public class formPRJ : System.Windows.Forms.Form {
        internal System.Windows.Forms.Label label7;
        internal System.Windows.Forms.GroupBox groupBox1;
        internal System.Windows.Forms.Label label8;
        internal System.Windows.Forms.Label label6;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Button btnSetState;
        internal System.Windows.Forms.Button btnDelIno;
        internal System.Windows.Forms.Button btnGetInfo;
        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnSetInfo;
        internal System.Windows.Forms.Button btnGetList;
        internal System.Windows.Forms.Button btnAlloc;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Button btnGetState;
        internal System.Windows.Forms.ComboBox cbState;
        internal System.Windows.Forms.Label label11;
        private System.Windows.Forms.GroupBox groupBox5;
        internal System.Windows.Forms.Label label21;
        internal System.Windows.Forms.Label label22;
        internal System.Windows.Forms.TextBox txtMidCount;
        private System.Windows.Forms.GroupBox groupBox4;
        internal System.Windows.Forms.ComboBox cbCarid;
        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.TextBox txtCarCount;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.ComboBox cbRcpid;
        internal System.Windows.Forms.ComboBox cbMF;
        internal System.Windows.Forms.ComboBox cbMid;
        internal System.Windows.Forms.ComboBox cbCeid;
        internal System.Windows.Forms.ComboBox cbStart;
        internal System.Windows.Forms.ComboBox cbPr;
        internal System.Windows.Forms.Label label3;

        /// <summary>
        /// Equipment id that every ObdeLia object on this form is built with. It must be set before
        /// Load runs, because Load creates obj_info from it.
        /// </summary>
        public int eqid;
        private formMain fm;

        /// <summary>
        /// Capacity of each parallel id/name array below. It is also passed as the limit to every
        /// get_id_list call.
        /// </summary>
        private const int MAX_ID = 512;

        /// <summary>
        /// Counts returned by the last get_id_list calls. Only the first N entries of the matching
        /// arrays are read as valid.
        /// </summary>
        private int id_count;
        private int carid_count;
        private int rcpid_count;
        private int ceid_count;
        /// <summary>
        /// Parallel arrays: entry i of an id list and entry i of its name list describe the same
        /// record, filled by get_id_list.
        /// </summary>
        private string[] id_list = new string[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        private string[] carid_list = new string[MAX_ID];
        private string[] carname_list = new string[MAX_ID];
        private string[] rcpid_list = new string[MAX_ID];
        private string[] rcpname_list = new string[MAX_ID];
        private uint[] ceid_list = new uint[MAX_ID];
        private string[] cename_list = new string[MAX_ID];

        /// <summary>
        /// Shared process-job object. Get, delete and state buttons act on it, and btnSetInfo_Click
        /// replaces it with a new object for the selected PRJID.
        /// </summary>
        private ObdeLia.DshPrj obj_info;

        /// <summary>
        /// Reply holders for the sends. Each handler creates a new holder before sending and passes
        /// it by ref, to send (where the callback receives it) or to send_wait.
        /// </summary>
        private ObdeLia.DshS16Rsp erinfo5;
        private ObdeLia.DshS16Rsp erinfo11;
        private ObdeLia.DshS16MultiPrjRsp erinfo15;
        private ObdeLia.DshS16MultiPrjRsp erinfo17;
        private ObdeLia.DshPrjStateList list19;

        /// <summary>
        /// Space count passed by ref to the S16F21 sends. In send_wait mode it is logged once the
        /// call returns 0.
        /// </summary>
        private int prj_space = 0;
        private System.Windows.Forms.GroupBox gbS16F5;
        internal System.Windows.Forms.Button btnS16F5;
        internal System.Windows.Forms.Label label20;
        internal System.Windows.Forms.Label label19;
        internal System.Windows.Forms.Label label18;
        internal System.Windows.Forms.Label label17;
        internal System.Windows.Forms.ComboBox cbCount;
        internal System.Windows.Forms.ComboBox cbCmd;
        internal System.Windows.Forms.TextBox txtParavalue;
        internal System.Windows.Forms.TextBox txtParacmd;
        private System.Windows.Forms.GroupBox gbS16Fx;
        internal System.Windows.Forms.Label label15;
        internal System.Windows.Forms.Button btnS16F21;
        internal System.Windows.Forms.Label label16;
        internal System.Windows.Forms.Button btnS16F19;
        internal System.Windows.Forms.Label label14;
        internal System.Windows.Forms.Button btnS16F17;
        internal System.Windows.Forms.Label label13;
        internal System.Windows.Forms.Button btnS16F15;
        internal System.Windows.Forms.Label label12;
        internal System.Windows.Forms.Button btnS16F11;
        private System.ComponentModel.IContainer components = null;

        public formPRJ() {
            InitializeComponent();
        }

        /// <summary>
        /// リソースの後始末をします。
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The callbacks are kept in static fields, so each delegate is created once and stays
        /// referenced while sends are outstanding. Because the callbacks are static, they cannot
        /// reach form fields and work only through DshLog, disp_prj_info and go_flag.
        /// </summary>
        private static ObdeLia.PrilavelCallback.callback_s16f5 cback_s16f5 = new ObdeLia.PrilavelCallback.callback_s16f5(
            callback_S16F5
            );
        private static ObdeLia.PrilavelCallback.callback_s16f11 cback_s16f11 = new ObdeLia.PrilavelCallback.callback_s16f11(
            callback_S16F11
            );

        private static ObdeLia.PrilavelCallback.callback_s16f15 cback_s16f15 = new ObdeLia.PrilavelCallback.callback_s16f15(
            callback_S16F15
            );
        private static ObdeLia.PrilavelCallback.callback_s16f17 cback_s16f17 = new ObdeLia.PrilavelCallback.callback_s16f17(
            callback_S16F17
            );
        private static ObdeLia.PrilavelCallback.callback_s16f19 cback_s16f19 = new ObdeLia.PrilavelCallback.callback_s16f19(
            callback_S16F19
            );
        private static ObdeLia.PrilavelCallback.callback_s16f21 cback_s16f21 = new ObdeLia.PrilavelCallback.callback_s16f21(
            callback_S16F21
            );

        /// <summary>
        /// Order matters here. obj_info must exist before setup_list, which reads the PRJID list
        /// through it, and setup_state_list fills cbStart, cbPr, cbMid and cbCmd, which
        /// set_prj_info and the send handlers read later.
        /// </summary>
        private void formPRJ_Load(object sender, System.EventArgs e) {
            this.fm = formMain.fm;

            // Places the form at the top of the screen, directly to the right of the main form.
            this.Top = 0;
            this.Left = formMain.fm.Left + formMain.fm.Width;

            // When ck_equip() returns true, the message groups and the repeat-send buttons are
            // disabled. Record editing stays available.
            if (this.fm.ck_equip()) {
                this.gbS16Fx.Enabled = false;
                this.gbS16F5.Enabled = false;
                
                this.btnEnable.Enabled = false;
                this.btnDisable.Enabled = false;
            }

            obj_info = new ObdeLia.DshPrj(this.eqid);

            setup_list();
            setup_state_list();

            // cbMF starts at -1, so setting index 0 raises cbMF_SelectedIndexChanged, which
            // enables the carrier controls and disables the material ones.
            this.cbMF.SelectedIndex = 0;
            this.cbCount.SelectedIndex = 0;
        }

        /// <summary>
        /// Frees this form's slot in formid.fPRJ and re-enables the main form's PRJ button, so the
        /// main form can open a new instance.
        /// </summary>
        private void formPRJ_FormClosing(object sender, FormClosingEventArgs e) {
            formid.fPRJ[this.eqid] = null;
            formMain.fm.btnPrj.Enabled = true;

            class_form_info.reset_form_info(this.eqid, 16);

        }

        private void btnQuit_Click(object sender, System.EventArgs e) {
            Close();
        }

        /// <summary>
        /// Refills the PRJID, carrier, recipe and CEID combos from fresh get_id_list calls. When a
        /// list is empty, the PRJID, carrier and recipe combos show "----" with no selection;
        /// otherwise the first entry is selected.
        /// </summary>
        private void setup_list() {
            this.id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);

            cbId.Items.Clear();

            cbId.Text = "----";

            if (this.id_count > 0) {
                for (int i = 0; i < this.id_count; i++) {
                    cbId.Items.Add(this.id_list[i]);
                }
                cbId.SelectedIndex = 0;
            }

            // Carrier and recipe lists come from new DshCar and DshRecipe objects built for the
            // same eqid.
            ObdeLia.DshCar obj_car = new ObdeLia.DshCar(this.eqid);

            this.carid_count = obj_car.get_id_list(this.carid_list, this.carname_list, MAX_ID);

            cbCarid.Items.Clear();

            cbCarid.Text = "----";

            if (this.carid_count > 0) {
                for (int i = 0; i < this.carid_count; i++) {
                    cbCarid.Items.Add(this.carid_list[i]);
                }
                cbCarid.SelectedIndex = 0;
            }

            ObdeLia.DshRecipe obj_rcp = new ObdeLia.DshRecipe(this.eqid);

            this.rcpid_count = obj_rcp.get_id_list(this.rcpid_list, this.rcpname_list, MAX_ID);

            cbRcpid.Items.Clear();
            cbRcpid.Text = "----";

            if (this.rcpid_count > 0) {
                for (int i = 0; i < this.rcpid_count; i++) {
                    cbRcpid.Items.Add(this.rcpid_list[i]);
                }
                cbRcpid.SelectedIndex = 0;
            }

            // cbCeid shows CE names, not ids. set_prj_info maps the selected index back to
            // ceid_list, so the two arrays must keep the same order.
            ObdeLia.DshCE obj_ce = new ObdeLia.DshCE(this.eqid, 0);

            this.ceid_count = obj_ce.get_id_list(this.ceid_list, this.cename_list, MAX_ID);

            cbCeid.Items.Clear();

            if (this.ceid_count > 0) {
                for (int i = 0; i < this.ceid_count; i++) {
                    cbCeid.Items.Add(this.cename_list[i]);
                }
                cbCeid.SelectedIndex = 0;
            }

        }

        /// <summary>
        /// Appends a newline to every message before it goes to DshLog.
        /// </summary>
        private void OutLog(string str) {
            DshLog.log(str + "\n");
        }

        private void disp_obj_info() {

            disp_prj_info.disp_DshPrj(ref this.obj_info);

            this.OutLog("");
        }

        /// <summary>
        /// Asks for a new PRJID, with "PRJID001" offered as the default. The id is allocated only
        /// when DlgBox returns 0.
        /// </summary>
        private void btnAlloc_Click(object sender, System.EventArgs e) {
            string str = "";

            int ei = dlg_id.DlgBox("Allocate PRJID ", "AllocateするPRJIDを入力してください。", "PRJID001", ref str);
            if (ei == 0) {
                ei = obj_info.alloc_id(str);
                OutLog("  obj_info.alloc_id() ei = " + ei.ToString());

                setup_list();

                // Reselects the new id after the list is rebuilt. If the id is not in the list,
                // the selection setup_list made (index 0) stays.
                for (int i = 0; i < id_count; i++) {
                    if (id_list[i] == str) {
                        cbId.SelectedIndex = i;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Logs each PRJID with its index padded by LeftPad to width 3, then rebuilds all four
        /// combos with setup_list.
        /// </summary>
        private void btnGetList_Click(object sender, System.EventArgs e) {
            id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);
            OutLog("  GetList() id_count = " + id_count.ToString());

            for (int i = 0; i < id_count; i++) {
                OutLog(
                    "   " + ObdeLia.DshLib.LeftPad(i.ToString(), 3) + ". = " +
                    id_list[i] +
                    "\n"
                    );
            }

            setup_list();
        }

        /// <summary>
        /// Does nothing without a selected PRJID.
        /// </summary>
        private void btnSetInfo_Click(object sender, System.EventArgs e) {

            if (cbId.SelectedIndex < 0) return;
            // Replaces obj_info with a fresh object for the selected id. Later Get, Delete and
            // state actions use this new object.
            obj_info = new ObdeLia.DshPrj(this.eqid, this.id_list[this.cbId.SelectedIndex], 13);

            // obj_info.set() runs only after set_prj_info returns 0. A missing carrier, recipe or
            // material stops the handler, and set_prj_info has already logged the reason.
            int ei = set_prj_info();
            if (ei != 0) {
                return;
            }
            ei = obj_info.set();

            OutLog("  obj_info.set()  ei=" + ei.ToString());

            disp_obj_info();
        }

        private void btnGetInfo_Click(object sender, System.EventArgs e) {

            // Needs a selected PRJID, as the set and delete handlers do: with none there is
            // nothing to read.
            if (cbId.SelectedIndex < 0) return;
            int ei = obj_info.get(id_list[cbId.SelectedIndex]);

            OutLog("  obj_info.get() ei=" + ei.ToString());

            // Here any non-negative result counts as success, while the send handlers accept only
            // 0.
            if (ei >= 0) {

                disp_obj_info();

            }

        }

        /// <summary>
        /// Deletes the selected PRJID and rebuilds the lists, so the selection moves to the first
        /// remaining id, or to "----" when none remain.
        /// </summary>
        private void btnDelIno_Click(object sender, System.EventArgs e) {

            if (cbId.SelectedIndex < 0) return;
            int ei = obj_info.delete(id_list[cbId.SelectedIndex]);

            OutLog("  obj_info.delete() ei=" + ei.ToString());

            setup_list();
        }

        /// <summary>
        /// Only changes the state held in obj_info; nothing is sent. Index 0 is QUEUED through 6
        /// PAUSING, in the order setup_state_list adds them.
        /// </summary>
        private void btnSetState_Click(object sender, System.EventArgs e) {

            this.obj_info.state = Convert.ToInt32(cbState.SelectedIndex);

        }

        /// <summary>
        /// Logs the state held in the local obj_info next to the id shown in cbId.
        /// </summary>
        private void btnGetState_Click(object sender, System.EventArgs e) {

            int istate = obj_info.state;

            OutLog("    prjid = " + cbId.Text + "  state = " + istate.ToString());

        }

        /// <summary>
        /// Maps the cbMF item to its MF code. Index 0 "CARRIER (13)" gives 13, index 1 "MATERIAL
        /// (14)" gives 14, and anything else, including "OTHERS (0)", gives 0.
        /// </summary>
        private int get_MF() {
            int MF = 0;
            if (cbMF.SelectedIndex == 0) {
                MF = 13;
            } else if (cbMF.SelectedIndex == 1) {
                MF = 14;
            } else {
                MF = 0;
            }
            return MF;
        }
        
        /// <summary>
        /// Fills obj_info from the form. Returns -1 and logs when no carrier or recipe is selected,
        /// or when the MID count is above the listed MIDs, and 0 otherwise. Convert.ToInt32 throws
        /// FormatException when cbPr, cbStart or a count box holds non-numeric text.
        /// </summary>
        private int set_prj_info() {
            int i;

            // cbPr and cbStart hold "0" and "1", and setup_state_list selects "1" for Pr and "0"
            // for Start.
            int Pr = Convert.ToInt32(this.cbPr.Text);
            int Start = Convert.ToInt32(this.cbStart.Text);

            // This local hides the field of the same name, so at most one CEID, the selected one,
            // is appended, and none when no CEID is selected.
            int ceid_count = (cbCeid.SelectedIndex == -1) ? 0 : 1;

            uint ceid = (cbCeid.SelectedIndex == -1) ? 0u : this.ceid_list[cbCeid.SelectedIndex];

            int MF = get_MF();

            int count_car = 0;
            int count_mid = 0;

            string[] sCarid = new string[25];
            string[] sMid = new string[25];

            // MF 13 and MF 0 both take the carrier branch; only MF 14 reads MIDs.
            if (MF != 14) {
                count_car = Convert.ToInt32(this.txtCarCount.Text);

                // A carrier must be selected, and the count may not exceed the listed carriers.
                if (cbCarid.SelectedIndex == -1
                    || count_car > this.cbCarid.Items.Count) {
                    OutLog(" !! carrier not set");
                    return -1;
                }

                // Carriers are taken from the top of cbCarid, not from the selected item. With a
                // count of 2 and items C1, C2, C3, C1 and C2 are used.
                for (i = 0; i < count_car; i++) {
                    sCarid[i] = this.cbCarid.Items[i].ToString();
                }
            }
            else {
                count_mid = Convert.ToInt32(this.txtMidCount.Text);

                // MIDs are read from the top of cbMid, MID-0 up to MID-(count-1). cbMid holds 25
                // items, so a larger count is refused.
                if (count_mid > this.cbMid.Items.Count) {
                    OutLog(" !! material not set");
                    return -1;
                }
                for (i = 0; i < count_mid; i++)
                    sMid[i] = this.cbMid.Items[i].ToString();
            }

            // The recipe check comes after the carrier or MID check, so obj_info is changed only
            // when every check has passed.
            if (cbRcpid.SelectedIndex == -1) {
                OutLog(" !! recipe not found");
                return -1;
            } else {
                string rcpid = cbRcpid.Text;

                // init_set gets the PRJID text, MF code, Pr, recipe id and Start before the
                // recipe, carriers, MIDs and CEID are added.
                obj_info.init_set(this.cbId.Text, MF, Pr, rcpid, Start);

                // Reads the recipe by id, attaches it to obj_info and then disposes the local
                // recipe object.
                ObdeLia.DshRecipe ro = new ObdeLia.DshRecipe(rcpid);
                ro.get();

                obj_info.recipe_class = ro;

                ro.Dispose();

                // Each carrier id is added to obj_info.carid in list order, and its DshCar is read
                // and attached as car_class in turn.
                for (i = 0; i < count_car; i++) {
                    obj_info.carid = obj_info.carid + sCarid[i];
                    ObdeLia.DshCar co = new ObdeLia.DshCar(sCarid[i]);
                    co.get();

                    obj_info.car_class = co;

                    co.Dispose();
                }

                for (i = 0; i < count_mid; i++) {
                    obj_info.mid = obj_info.mid + sMid[i];
                }

                // Runs once when a CEID is selected and not at all otherwise, as the local count
                // is 0 or 1.
                for (i = 0; i < ceid_count; i++) {
                    obj_info.add_ceid(ceid_list[cbCeid.SelectedIndex]);
                }

                return 0;
            }
        }

        /// <summary>
        /// Sets up the fixed lists. cbMid gets 25 items, MID-0 to MID-24, which matches the 25-slot
        /// sMid array and the default MID count of 25.
        /// </summary>
        private void setup_state_list() {
            cbState.Items.Clear();
            cbState.Items.Add("QUEUED");
            cbState.Items.Add("SETTING_UP");
            cbState.Items.Add("WAITING_FOR_START");
            cbState.Items.Add("PROCESSING");
            cbState.Items.Add("PROCESS_COMPLETE");
            cbState.Items.Add("(RESERVED)");
            cbState.Items.Add("PAUSING");
            cbState.SelectedIndex = 0;

            cbMid.Items.Clear();

            for (int ii = 0; ii < 25; ii++)
                cbMid.Items.Add("MID-" + ii.ToString());

            cbMid.SelectedIndex = 0;
            // cbStart index 0 is "0" and cbPr index 1 is "1", as set in InitializeComponent.
            this.cbStart.SelectedIndex = 0;
            this.cbPr.SelectedIndex = 1;

            // The selected command text is sent as-is by btnS16F5_Click.
            cbCmd.Items.Clear();
            this.cbCmd.Items.Add("ABORT");
            this.cbCmd.Items.Add("STOP");
            this.cbCmd.Items.Add("CANCEL");
            this.cbCmd.Items.Add("PAUSE");
            this.cbCmd.Items.Add("RESUME");
            this.cbCmd.Items.Add("START");
            this.cbCmd.SelectedIndex = 0;
        }

        /// <summary>
        /// Index 0 enables the carrier group and disables the material group. Every other index,
        /// including OTHERS, does the reverse.
        /// </summary>
        private void cbMF_SelectedIndexChanged(object sender, System.EventArgs e) {
            int i = this.cbMF.SelectedIndex;
            if (i == 0) {
                this.label4.Enabled = true;
                this.txtCarCount.Enabled = true;
                this.label5.Enabled = true;
                this.cbCarid.Enabled = true;
                this.label22.Enabled = false;
                this.txtMidCount.Enabled = false;
                this.label21.Enabled = false;
                this.cbMid.Enabled = false;
            }
            else {
                this.label4.Enabled = false;
                this.txtCarCount.Enabled = false;
                this.label5.Enabled = false;
                this.cbCarid.Enabled = false;
                this.label22.Enabled = true;
                this.txtMidCount.Enabled = true;
                this.label21.Enabled = true;
                this.cbMid.Enabled = true;
            }
        }

        /// <summary>
        /// Needs at least one PRJID. The command goes for whatever text cbId and cbCmd show.
        /// </summary>
        private void btnS16F5_Click(object sender, System.EventArgs e) {
            if (id_count == 0) return;

            // cbCount index 0 sends no parameter. Index 1 adds one name/value pair taken from
            // txtParacmd and txtParavalue.
            int i = cbCount.SelectedIndex;

            ObdeLia.DshS16F5Send obj =
                new ObdeLia.DshS16F5Send(this.eqid, cbId.Text, cbCmd.Text);

            if (i > 0) {
                obj.add_para(txtParacmd.Text, txtParavalue.Text);
            }

            erinfo5 = new ObdeLia.DshS16Rsp();

            int ei;
            // Send mode 0 hands the reply to cback_s16f5, passing 1605u as the last argument; the
            // callback does not read it. Any other mode calls send_wait and shows the reply here
            // when it returns 0.
            if (formMain.fm.get_send_mode() == 0) {
                ei = obj.send(ref erinfo5, cback_s16f5, 1605u);
                OutLog("  send_class.send_S16F5() ei = " + ei.ToString());
            } else {
                ei = obj.send_wait(ref erinfo5);
                OutLog("  S16F5 send_wait() ei = " + ei.ToString());
                if (ei == 0) {
                    disp_prj_info.disp_DshS16Rsp(6, ref erinfo5);
                }
            }
        }

        /// <summary>
        /// Logs end_status and shows the reply only on 0. It then disposes the reply in every case.
        /// </summary>
        private static int callback_S16F5(int eqid, int end_status, ref ObdeLia.DshS16Rsp errinfo, uint upara) {

            DshLog.log("  ! send_class send_S16F5 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0) {
                disp_prj_info.disp_DshS16Rsp(6, ref errinfo);
            }
            errinfo.Dispose();
            return 0;
        }

        /// <summary>
        /// Every exit path resets go_flag unless an asynchronous send has started; in that case
        /// callback_S16F11 resets it. Without these resets the timer would stop resending.
        /// </summary>
        private void btnS16F11_Click(object sender, System.EventArgs e) {
            if (id_count == 0) { go_flag = 0; return; }

            // Reads the selected job into a fresh DshPrj and sends it. obj_info is not used.
            ObdeLia.DshPrj pj = new ObdeLia.DshPrj(this.eqid);

            int i = pj.get(this.cbId.Text);
            if (i < 0) {
                OutLog("prj_class.get error");
                go_flag = 0;
                return;
            }

            erinfo11 = new ObdeLia.DshS16Rsp();

            ObdeLia.PrilavelS16F11Send obj =
                new ObdeLia.PrilavelS16F11Send(this.eqid, ref pj);

            int ei;
            // A failed asynchronous send never reaches the callback, so go_flag is cleared here.
            if (formMain.fm.get_send_mode() == 0) {
                ei = obj.send(ref erinfo11, cback_s16f11, 1611u);
                OutLog("  send_class.send_S16F11() ei = " + ei.ToString());
                if (ei != 0) go_flag = 0;
            }
            else {
                ei = obj.send_wait(ref erinfo11);
                // send_wait has returned, so the timer may start the next send.
                go_flag = 0;
                OutLog("  S16F11 send_wait() ei = " + ei.ToString());
                if (ei == 0) {
                    disp_prj_info.disp_DshS16Rsp(12, ref erinfo11);
                }
            }
        }

        /// <summary>
        /// Besides logging and showing the reply, this callback releases go_flag, so the next timer
        /// tick can send again.
        /// </summary>
        private static int callback_S16F11(int eqid, int end_status, ref ObdeLia.DshS16Rsp errinfo, uint upara) {
            DshLog.log("  ! send_class send_S16F11 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0) {
                disp_prj_info.disp_DshS16Rsp(12, ref errinfo);
            }
            errinfo.Dispose();
            go_flag = 0;
            return 0;
        }

        /// <summary>
        /// Sends a request for just the selected PRJID, added once with add_id.
        /// </summary>
        private void btnS16F15_Click(object sender, System.EventArgs e) {
            if (id_count == 0) return;

            ObdeLia.PrilavelS16F15Send obj = new ObdeLia.PrilavelS16F15Send(this.eqid);

            erinfo15 = new ObdeLia.DshS16MultiPrjRsp();

            obj.add_id(this.cbId.Text);

            int ei;
            if (formMain.fm.get_send_mode() == 0) {
                ei = obj.send(ref erinfo15, cback_s16f15, 1615u);
                OutLog("  send_class.send_S16F15() ei = " + ei.ToString());
            }
            else {
                ei = obj.send_wait(ref erinfo15);
                OutLog("  S16F15 send_wait() ei = " + ei.ToString());
                if (ei == 0) {
                    disp_prj_info.disp_DshS16MultiPrjRsp(16, ref erinfo15);
                }
            }
        }

        private static int callback_S16F15(int eqid, int end_status, ref ObdeLia.DshS16MultiPrjRsp errinfo, uint upara) {
            DshLog.log("  ! send_class send_S16F15 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0) {
                disp_prj_info.disp_DshS16MultiPrjRsp(16, ref errinfo);
            }
            errinfo.Dispose();
            return 0;
        }

        /// <summary>
        /// Needs at least one PRJID, as the S16F15 handler does.
        /// </summary>
        private void btnS16F17_Click(object sender, System.EventArgs e) {
            if (id_count == 0) return;

            ObdeLia.PrilavelS16F17Send obj = new ObdeLia.PrilavelS16F17Send(this.eqid);

            erinfo17 = new ObdeLia.DshS16MultiPrjRsp();

            // The selected PRJID is appended to the request's prjid list, which starts empty
            // because obj is new.
            obj.list.prjid = obj.list.prjid + this.cbId.Text;

            int ei;
            if (formMain.fm.get_send_mode() == 0) {

                ei = obj.send(ref erinfo17, cback_s16f17, 1617u);
                OutLog("  send_class.send_S16F17() ei = " + ei.ToString());

            } else {

                ei = obj.send_wait(ref erinfo17);
                OutLog("  S16F17 send_wait() ei = " + ei.ToString());
                if (ei == 0) {

                    disp_prj_info.disp_DshS16MultiPrjRsp(18, ref erinfo17);

                }
            }
        }

        private static int callback_S16F17(int eqid, int end_status, ref ObdeLia.DshS16MultiPrjRsp errinfo, uint upara) {

            DshLog.log("  ! send_class send_S16F17 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0) {
                disp_prj_info.disp_DshS16MultiPrjRsp(18, ref errinfo);
            }
            errinfo.Dispose();
            return 0;

        }

        /// <summary>
        /// Sends no id, so it works even when the PRJID list is empty.
        /// </summary>
        private void btnS16F19_Click(object sender, System.EventArgs e) {

            ObdeLia.PrilavelS16F19Send obj = new ObdeLia.PrilavelS16F19Send(this.eqid);

            list19 = new ObdeLia.DshPrjStateList();

            int ei;
            if (formMain.fm.get_send_mode() == 0) {

                ei = obj.send(ref list19, cback_s16f19, 1619u);
                OutLog("  send_class.send_S16F19() ei = " + ei.ToString());

            } else {

                ei = obj.send_wait(ref list19);
                OutLog("  S16F19 send_wait() ei = " + ei.ToString());
                if (ei == 0) {

                    disp_prj_info.disp_DshPrjStateList(ref list19);

                }               
            }
        }

        private static int callback_S16F19(int eqid, int end_status, ref ObdeLia.DshPrjStateList list, uint upara) {

            DshLog.log("  ! send_class send_S16F19 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0) {
                disp_prj_info.disp_DshPrjStateList(ref list);
            }
            list.Dispose();

            return 0;
        }

        /// <summary>
        /// Needs no selection. The result arrives as an integer, not a reply object.
        /// </summary>
        private void btnS16F21_Click(object sender, System.EventArgs e) {

            ObdeLia.PrilavelS16F21Send obj = new ObdeLia.PrilavelS16F21Send(this.eqid);

            int ei;
            if (formMain.fm.get_send_mode() == 0) {

                // In mode 0 the count reaches callback_S16F21, which logs it. In send_wait mode it
                // is logged from prj_space.
                ei = obj.send(ref prj_space, cback_s16f21, 1621u);
                OutLog("  send_class.send_S16F21() ei = " + ei.ToString());

            } else {

                ei = obj.send_wait(ref prj_space);
                OutLog("  S16F21 send_wait() ei = " + ei.ToString());
                if (ei == 0) {
                    OutLog( "    prj space = " + prj_space.ToString() );
                }
            }
        }

        /// <summary>
        /// Nothing to dispose here, since the result is a plain int.
        /// </summary>
        private static int callback_S16F21(int eqid, int end_status, ref int count, uint upara) {

            DshLog.log("  ! send_class send_S16F21 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0) {
                DshLog.log("       prj space = " + count.ToString());
            }
            return 0;
        }


        /// <summary>
        /// Static, so every open formPRJ shares it. 1 means an S16F11 started by the timer has not
        /// finished, and timer ticks skip sending until it is 0 again.
        /// </summary>
        private static int go_flag = 0;
        private System.Windows.Forms.Timer timer1;
        internal System.Windows.Forms.TextBox txtCount;
        internal System.Windows.Forms.Button btnEnable;
        internal System.Windows.Forms.Button btnDisable;
        /// <summary>
        /// Number of S16F11 sends started by the timer since the last Enable click, shown in
        /// txtCount.
        /// </summary>
        private static int t_count = 0;

        /// <summary>
        /// Resets the counter and starts a 1000 ms timer. The two buttons swap their enabled state
        /// so only one of them can be pressed.
        /// </summary>
        private void btnEnable_Click(object sender, EventArgs e) {
            t_count = 0;
            timer1.Interval = 1000;
            timer1.Enabled = true;
            btnEnable.Enabled = false;
            btnDisable.Enabled = true;
        }

        private void btnDisable_Click(object sender, EventArgs e) {
            timer1.Enabled = false;
            btnEnable.Enabled = true;
            btnDisable.Enabled = false;
        }

        /// <summary>
        /// Each tick starts one S16F11 send, and only while no earlier one is pending.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e) {
          
            // The timer is stopped while the handler runs, so a slow send_wait does not let ticks
            // pile up.
            timer1.Enabled = false;
            if (go_flag==0) {
                go_flag = 1;
                t_count++;
                txtCount.Text = t_count.ToString();
                btnS16F11_Click(sender, e);
              
            }
            // Restarted even when no send was made, so the check repeats each second until Disable
            // is pressed.
            timer1.Enabled = true;
        }

        /// <summary>
        /// Builds and places every control and wires the event handlers. Item lists set here feed
        /// the code above: cbMF items must stay in the order get_MF expects, cbCount holds 0 or 1
        /// parameters, and the carrier and MID count boxes default to 1 and 25.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            this.label7 = new System.Windows.Forms.Label();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.cbPr = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.cbStart = new System.Windows.Forms.ComboBox();
            this.cbCeid = new System.Windows.Forms.ComboBox();
            this.cbMF = new System.Windows.Forms.ComboBox();
            this.cbRcpid = new System.Windows.Forms.ComboBox();
            this.cbState = new System.Windows.Forms.ComboBox();
            this.label11 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.btnSetState = new System.Windows.Forms.Button();
            this.btnDelIno = new System.Windows.Forms.Button();
            this.btnGetInfo = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnSetInfo = new System.Windows.Forms.Button();
            this.btnGetList = new System.Windows.Forms.Button();
            this.btnAlloc = new System.Windows.Forms.Button();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.btnGetState = new System.Windows.Forms.Button();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.cbMid = new System.Windows.Forms.ComboBox();
            this.label21 = new System.Windows.Forms.Label();
            this.label22 = new System.Windows.Forms.Label();
            this.txtMidCount = new System.Windows.Forms.TextBox();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.cbCarid = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.txtCarCount = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.gbS16F5 = new System.Windows.Forms.GroupBox();
            this.btnS16F5 = new System.Windows.Forms.Button();
            this.label20 = new System.Windows.Forms.Label();
            this.label19 = new System.Windows.Forms.Label();
            this.label18 = new System.Windows.Forms.Label();
            this.label17 = new System.Windows.Forms.Label();
            this.cbCount = new System.Windows.Forms.ComboBox();
            this.cbCmd = new System.Windows.Forms.ComboBox();
            this.txtParavalue = new System.Windows.Forms.TextBox();
            this.txtParacmd = new System.Windows.Forms.TextBox();
            this.gbS16Fx = new System.Windows.Forms.GroupBox();
            this.label15 = new System.Windows.Forms.Label();
            this.btnS16F21 = new System.Windows.Forms.Button();
            this.label16 = new System.Windows.Forms.Label();
            this.btnS16F19 = new System.Windows.Forms.Button();
            this.label14 = new System.Windows.Forms.Label();
            this.btnS16F17 = new System.Windows.Forms.Button();
            this.label13 = new System.Windows.Forms.Label();
            this.btnS16F15 = new System.Windows.Forms.Button();
            this.label12 = new System.Windows.Forms.Label();
            this.btnS16F11 = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.txtCount = new System.Windows.Forms.TextBox();
            this.btnEnable = new System.Windows.Forms.Button();
            this.btnDisable = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            this.groupBox5.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.gbS16F5.SuspendLayout();
            this.gbS16Fx.SuspendLayout();
            this.SuspendLayout();
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(8, 107);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(108, 20);
            this.label7.TabIndex = 97;
            this.label7.Text = "prprocessstart";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.cbPr);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.cbStart);
            this.groupBox1.Controls.Add(this.cbCeid);
            this.groupBox1.Controls.Add(this.cbMF);
            this.groupBox1.Controls.Add(this.cbRcpid);
            this.groupBox1.Controls.Add(this.cbState);
            this.groupBox1.Controls.Add(this.label11);
            this.groupBox1.Controls.Add(this.label7);
            this.groupBox1.Controls.Add(this.label8);
            this.groupBox1.Controls.Add(this.label6);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Location = new System.Drawing.Point(174, 42);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(179, 202);
            this.groupBox1.TabIndex = 162;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "設定情報";
            // 
            // cbPr
            // 
            this.cbPr.Items.AddRange(new object[] {
            "0",
            "1"});
            this.cbPr.Location = new System.Drawing.Point(115, 55);
            this.cbPr.Name = "cbPr";
            this.cbPr.Size = new System.Drawing.Size(47, 20);
            this.cbPr.TabIndex = 174;
            this.cbPr.Text = "comboBox1";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(8, 55);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(88, 20);
            this.label3.TabIndex = 173;
            this.label3.Text = "prrecipemethod";
            // 
            // cbStart
            // 
            this.cbStart.Items.AddRange(new object[] {
            "0",
            "1"});
            this.cbStart.Location = new System.Drawing.Point(115, 107);
            this.cbStart.Name = "cbStart";
            this.cbStart.Size = new System.Drawing.Size(47, 20);
            this.cbStart.TabIndex = 172;
            this.cbStart.Text = "comboBox1";
            // 
            // cbCeid
            // 
            this.cbCeid.Location = new System.Drawing.Point(43, 145);
            this.cbCeid.Name = "cbCeid";
            this.cbCeid.Size = new System.Drawing.Size(119, 20);
            this.cbCeid.TabIndex = 171;
            this.cbCeid.Text = "comboBox1";
            // 
            // cbMF
            // 
            this.cbMF.Items.AddRange(new object[] {
            "CARRIER (13)",
            "MATERIAL (14)",
            "OTHERS (0)"});
            this.cbMF.Location = new System.Drawing.Point(49, 23);
            this.cbMF.Name = "cbMF";
            this.cbMF.Size = new System.Drawing.Size(113, 20);
            this.cbMF.TabIndex = 170;
            this.cbMF.SelectedIndexChanged += new System.EventHandler(this.cbMF_SelectedIndexChanged);
            // 
            // cbRcpid
            // 
            this.cbRcpid.Location = new System.Drawing.Point(49, 81);
            this.cbRcpid.Name = "cbRcpid";
            this.cbRcpid.Size = new System.Drawing.Size(113, 20);
            this.cbRcpid.TabIndex = 169;
            // 
            // cbState
            // 
            this.cbState.Location = new System.Drawing.Point(64, 171);
            this.cbState.Name = "cbState";
            this.cbState.Size = new System.Drawing.Size(98, 20);
            this.cbState.TabIndex = 168;
            this.cbState.Text = "comboBox1";
            // 
            // label11
            // 
            this.label11.Location = new System.Drawing.Point(8, 172);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(34, 16);
            this.label11.TabIndex = 167;
            this.label11.Text = "State";
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(8, 146);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(64, 16);
            this.label8.TabIndex = 95;
            this.label8.Text = "ceid";
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(8, 82);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(64, 16);
            this.label6.TabIndex = 89;
            this.label6.Text = "ﾚｼﾋﾟID";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(8, 24);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(64, 16);
            this.label2.TabIndex = 81;
            this.label2.Text = "mf";
            // 
            // btnSetState
            // 
            this.btnSetState.Location = new System.Drawing.Point(52, 192);
            this.btnSetState.Name = "btnSetState";
            this.btnSetState.Size = new System.Drawing.Size(104, 23);
            this.btnSetState.TabIndex = 158;
            this.btnSetState.Text = "PRJ State設定";
            this.btnSetState.Click += new System.EventHandler(this.btnSetState_Click);
            // 
            // btnDelIno
            // 
            this.btnDelIno.Location = new System.Drawing.Point(52, 163);
            this.btnDelIno.Name = "btnDelIno";
            this.btnDelIno.Size = new System.Drawing.Size(104, 23);
            this.btnDelIno.TabIndex = 156;
            this.btnDelIno.Text = "PRJID削除";
            this.btnDelIno.Click += new System.EventHandler(this.btnDelIno_Click);
            // 
            // btnGetInfo
            // 
            this.btnGetInfo.Location = new System.Drawing.Point(50, 134);
            this.btnGetInfo.Name = "btnGetInfo";
            this.btnGetInfo.Size = new System.Drawing.Size(104, 23);
            this.btnGetInfo.TabIndex = 154;
            this.btnGetInfo.Text = "PRJ情報取得";
            this.btnGetInfo.Click += new System.EventHandler(this.btnGetInfo_Click);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(50, 9);
            this.label1.Name = "label1";
            this.label1.Padding = new System.Windows.Forms.Padding(0, 2, 0, 0);
            this.label1.Size = new System.Drawing.Size(55, 16);
            this.label1.TabIndex = 146;
            this.label1.Text = "PrjID選択";
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(342, 514);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(53, 20);
            this.btnQuit.TabIndex = 167;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnSetInfo
            // 
            this.btnSetInfo.Location = new System.Drawing.Point(50, 106);
            this.btnSetInfo.Name = "btnSetInfo";
            this.btnSetInfo.Size = new System.Drawing.Size(104, 23);
            this.btnSetInfo.TabIndex = 152;
            this.btnSetInfo.Text = "PRJ情報設定";
            this.btnSetInfo.Click += new System.EventHandler(this.btnSetInfo_Click);
            // 
            // btnGetList
            // 
            this.btnGetList.Location = new System.Drawing.Point(49, 45);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new System.Drawing.Size(104, 23);
            this.btnGetList.TabIndex = 150;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
            // 
            // btnAlloc
            // 
            this.btnAlloc.Location = new System.Drawing.Point(50, 74);
            this.btnAlloc.Name = "btnAlloc";
            this.btnAlloc.Size = new System.Drawing.Size(104, 24);
            this.btnAlloc.TabIndex = 151;
            this.btnAlloc.Text = "新規ID割り当て";
            this.btnAlloc.Click += new System.EventHandler(this.btnAlloc_Click);
            // 
            // cbId
            // 
            this.cbId.Location = new System.Drawing.Point(106, 9);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(152, 20);
            this.cbId.TabIndex = 147;
            this.cbId.Text = "comboBox1";
            // 
            // btnGetState
            // 
            this.btnGetState.Location = new System.Drawing.Point(52, 221);
            this.btnGetState.Name = "btnGetState";
            this.btnGetState.Size = new System.Drawing.Size(104, 23);
            this.btnGetState.TabIndex = 160;
            this.btnGetState.Text = "PRJ State取得";
            this.btnGetState.Click += new System.EventHandler(this.btnGetState_Click);
            // 
            // groupBox5
            // 
            this.groupBox5.Controls.Add(this.cbMid);
            this.groupBox5.Controls.Add(this.label21);
            this.groupBox5.Controls.Add(this.label22);
            this.groupBox5.Controls.Add(this.txtMidCount);
            this.groupBox5.Location = new System.Drawing.Point(221, 250);
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.Size = new System.Drawing.Size(178, 72);
            this.groupBox5.TabIndex = 173;
            this.groupBox5.TabStop = false;
            this.groupBox5.Text = "MF=14 Material";
            // 
            // cbMid
            // 
            this.cbMid.Location = new System.Drawing.Point(54, 43);
            this.cbMid.Name = "cbMid";
            this.cbMid.Size = new System.Drawing.Size(113, 20);
            this.cbMid.TabIndex = 150;
            // 
            // label21
            // 
            this.label21.Location = new System.Drawing.Point(13, 44);
            this.label21.Name = "label21";
            this.label21.Size = new System.Drawing.Size(35, 19);
            this.label21.TabIndex = 96;
            this.label21.Text = "MID";
            // 
            // label22
            // 
            this.label22.Location = new System.Drawing.Point(11, 20);
            this.label22.Name = "label22";
            this.label22.Size = new System.Drawing.Size(55, 15);
            this.label22.TabIndex = 95;
            this.label22.Text = "MID数";
            // 
            // txtMidCount
            // 
            this.txtMidCount.Location = new System.Drawing.Point(75, 19);
            this.txtMidCount.Name = "txtMidCount";
            this.txtMidCount.Size = new System.Drawing.Size(48, 19);
            this.txtMidCount.TabIndex = 93;
            this.txtMidCount.Text = "25";
            this.txtMidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.cbCarid);
            this.groupBox4.Controls.Add(this.label5);
            this.groupBox4.Controls.Add(this.txtCarCount);
            this.groupBox4.Controls.Add(this.label4);
            this.groupBox4.Location = new System.Drawing.Point(10, 250);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(178, 72);
            this.groupBox4.TabIndex = 172;
            this.groupBox4.TabStop = false;
            this.groupBox4.Text = "MF=13 Carrier";
            // 
            // cbCarid
            // 
            this.cbCarid.Location = new System.Drawing.Point(63, 43);
            this.cbCarid.Name = "cbCarid";
            this.cbCarid.Size = new System.Drawing.Size(113, 20);
            this.cbCarid.TabIndex = 149;
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(13, 43);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(46, 17);
            this.label5.TabIndex = 91;
            this.label5.Text = "ｷｬﾘｱID";
            // 
            // txtCarCount
            // 
            this.txtCarCount.Location = new System.Drawing.Point(69, 19);
            this.txtCarCount.Name = "txtCarCount";
            this.txtCarCount.Size = new System.Drawing.Size(48, 19);
            this.txtCarCount.TabIndex = 90;
            this.txtCarCount.Text = "1";
            this.txtCarCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(13, 19);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(64, 16);
            this.label4.TabIndex = 89;
            this.label4.Text = "ｷｬﾘｱ数";
            // 
            // gbS16F5
            // 
            this.gbS16F5.Controls.Add(this.btnS16F5);
            this.gbS16F5.Controls.Add(this.label20);
            this.gbS16F5.Controls.Add(this.label19);
            this.gbS16F5.Controls.Add(this.label18);
            this.gbS16F5.Controls.Add(this.label17);
            this.gbS16F5.Controls.Add(this.cbCount);
            this.gbS16F5.Controls.Add(this.cbCmd);
            this.gbS16F5.Controls.Add(this.txtParavalue);
            this.gbS16F5.Controls.Add(this.txtParacmd);
            this.gbS16F5.Location = new System.Drawing.Point(221, 328);
            this.gbS16F5.Name = "gbS16F5";
            this.gbS16F5.Size = new System.Drawing.Size(182, 182);
            this.gbS16F5.TabIndex = 175;
            this.gbS16F5.TabStop = false;
            this.gbS16F5.Text = "PRJｺﾏﾝﾄﾞ S16F5";
            // 
            // btnS16F5
            // 
            this.btnS16F5.Location = new System.Drawing.Point(63, 145);
            this.btnS16F5.Name = "btnS16F5";
            this.btnS16F5.Size = new System.Drawing.Size(104, 23);
            this.btnS16F5.TabIndex = 174;
            this.btnS16F5.Text = "S16F5送信";
            this.btnS16F5.Click += new System.EventHandler(this.btnS16F5_Click);
            // 
            // label20
            // 
            this.label20.Location = new System.Drawing.Point(8, 113);
            this.label20.Name = "label20";
            this.label20.Size = new System.Drawing.Size(64, 18);
            this.label20.TabIndex = 170;
            this.label20.Text = "ParaVal";
            // 
            // label19
            // 
            this.label19.Location = new System.Drawing.Point(8, 85);
            this.label19.Name = "label19";
            this.label19.Size = new System.Drawing.Size(64, 18);
            this.label19.TabIndex = 169;
            this.label19.Text = "ParaCmd";
            // 
            // label18
            // 
            this.label18.Location = new System.Drawing.Point(6, 54);
            this.label18.Name = "label18";
            this.label18.Size = new System.Drawing.Size(64, 18);
            this.label18.TabIndex = 168;
            this.label18.Text = "ﾊﾟﾗﾒｰﾀ数";
            // 
            // label17
            // 
            this.label17.Location = new System.Drawing.Point(6, 23);
            this.label17.Name = "label17";
            this.label17.Size = new System.Drawing.Size(38, 18);
            this.label17.TabIndex = 167;
            this.label17.Text = "ｺﾏﾝﾄﾞ";
            // 
            // cbCount
            // 
            this.cbCount.Items.AddRange(new object[] {
            " 0 個",
            " 1 個"});
            this.cbCount.Location = new System.Drawing.Point(78, 52);
            this.cbCount.Name = "cbCount";
            this.cbCount.Size = new System.Drawing.Size(54, 20);
            this.cbCount.TabIndex = 149;
            this.cbCount.Text = "comboBox1";
            // 
            // cbCmd
            // 
            this.cbCmd.Location = new System.Drawing.Point(63, 21);
            this.cbCmd.Name = "cbCmd";
            this.cbCmd.Size = new System.Drawing.Size(113, 20);
            this.cbCmd.TabIndex = 148;
            this.cbCmd.Text = "comboBox1";
            // 
            // txtParavalue
            // 
            this.txtParavalue.Location = new System.Drawing.Point(78, 113);
            this.txtParavalue.Name = "txtParavalue";
            this.txtParavalue.Size = new System.Drawing.Size(96, 19);
            this.txtParavalue.TabIndex = 92;
            this.txtParavalue.Text = "pc1122";
            // 
            // txtParacmd
            // 
            this.txtParacmd.Location = new System.Drawing.Point(78, 82);
            this.txtParacmd.Name = "txtParacmd";
            this.txtParacmd.Size = new System.Drawing.Size(96, 19);
            this.txtParacmd.TabIndex = 91;
            this.txtParacmd.Text = "para-c";
            // 
            // gbS16Fx
            // 
            this.gbS16Fx.Controls.Add(this.label15);
            this.gbS16Fx.Controls.Add(this.btnS16F21);
            this.gbS16Fx.Controls.Add(this.label16);
            this.gbS16Fx.Controls.Add(this.btnS16F19);
            this.gbS16Fx.Controls.Add(this.label14);
            this.gbS16Fx.Controls.Add(this.btnS16F17);
            this.gbS16Fx.Controls.Add(this.label13);
            this.gbS16Fx.Controls.Add(this.btnS16F15);
            this.gbS16Fx.Controls.Add(this.label12);
            this.gbS16Fx.Controls.Add(this.btnS16F11);
            this.gbS16Fx.Location = new System.Drawing.Point(7, 328);
            this.gbS16Fx.Name = "gbS16Fx";
            this.gbS16Fx.Size = new System.Drawing.Size(205, 182);
            this.gbS16Fx.TabIndex = 174;
            this.gbS16Fx.TabStop = false;
            this.gbS16Fx.Text = "関連メッセージ送信";
            // 
            // label15
            // 
            this.label15.Location = new System.Drawing.Point(9, 150);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(71, 18);
            this.label15.TabIndex = 174;
            this.label15.Text = "Get Space";
            // 
            // btnS16F21
            // 
            this.btnS16F21.Location = new System.Drawing.Point(92, 145);
            this.btnS16F21.Name = "btnS16F21";
            this.btnS16F21.Size = new System.Drawing.Size(104, 23);
            this.btnS16F21.TabIndex = 173;
            this.btnS16F21.Text = "S16F21送信";
            this.btnS16F21.Click += new System.EventHandler(this.btnS16F21_Click);
            // 
            // label16
            // 
            this.label16.Location = new System.Drawing.Point(8, 118);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(78, 18);
            this.label16.TabIndex = 172;
            this.label16.Text = "GetAllJob";
            // 
            // btnS16F19
            // 
            this.btnS16F19.Location = new System.Drawing.Point(92, 113);
            this.btnS16F19.Name = "btnS16F19";
            this.btnS16F19.Size = new System.Drawing.Size(104, 23);
            this.btnS16F19.TabIndex = 171;
            this.btnS16F19.Text = "S16F19送信";
            this.btnS16F19.Click += new System.EventHandler(this.btnS16F19_Click);
            // 
            // label14
            // 
            this.label14.Location = new System.Drawing.Point(8, 86);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(71, 18);
            this.label14.TabIndex = 170;
            this.label14.Text = "PRJ　Deque";
            // 
            // btnS16F17
            // 
            this.btnS16F17.Location = new System.Drawing.Point(91, 81);
            this.btnS16F17.Name = "btnS16F17";
            this.btnS16F17.Size = new System.Drawing.Size(104, 23);
            this.btnS16F17.TabIndex = 169;
            this.btnS16F17.Text = "S16F17送信";
            this.btnS16F17.Click += new System.EventHandler(this.btnS16F17_Click);
            // 
            // label13
            // 
            this.label13.Location = new System.Drawing.Point(6, 54);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(85, 18);
            this.label13.TabIndex = 168;
            this.label13.Text = "PRJ生成(Multi)";
            // 
            // btnS16F15
            // 
            this.btnS16F15.Location = new System.Drawing.Point(91, 49);
            this.btnS16F15.Name = "btnS16F15";
            this.btnS16F15.Size = new System.Drawing.Size(104, 23);
            this.btnS16F15.TabIndex = 167;
            this.btnS16F15.Text = "S16F15送信";
            this.btnS16F15.Click += new System.EventHandler(this.btnS16F15_Click);
            // 
            // label12
            // 
            this.label12.Location = new System.Drawing.Point(8, 23);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(71, 18);
            this.label12.TabIndex = 166;
            this.label12.Text = "PRJ生成";
            // 
            // btnS16F11
            // 
            this.btnS16F11.Location = new System.Drawing.Point(91, 18);
            this.btnS16F11.Name = "btnS16F11";
            this.btnS16F11.Size = new System.Drawing.Size(104, 23);
            this.btnS16F11.TabIndex = 162;
            this.btnS16F11.Text = "S16F11送信";
            this.btnS16F11.Click += new System.EventHandler(this.btnS16F11_Click);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // txtCount
            // 
            this.txtCount.Location = new System.Drawing.Point(197, 522);
            this.txtCount.Name = "txtCount";
            this.txtCount.Size = new System.Drawing.Size(61, 19);
            this.txtCount.TabIndex = 178;
            this.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnEnable
            // 
            this.btnEnable.Location = new System.Drawing.Point(106, 518);
            this.btnEnable.Name = "btnEnable";
            this.btnEnable.Size = new System.Drawing.Size(85, 23);
            this.btnEnable.TabIndex = 177;
            this.btnEnable.Text = "連続送信開始";
            this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
            // 
            // btnDisable
            // 
            this.btnDisable.Location = new System.Drawing.Point(7, 518);
            this.btnDisable.Name = "btnDisable";
            this.btnDisable.Size = new System.Drawing.Size(91, 23);
            this.btnDisable.TabIndex = 176;
            this.btnDisable.Text = "連続送信停止";
            this.btnDisable.Click += new System.EventHandler(this.btnDisable_Click);
            // 
            // formPRJ
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(407, 553);
            this.Controls.Add(this.txtCount);
            this.Controls.Add(this.btnEnable);
            this.Controls.Add(this.btnDisable);
            this.Controls.Add(this.gbS16F5);
            this.Controls.Add(this.gbS16Fx);
            this.Controls.Add(this.groupBox5);
            this.Controls.Add(this.groupBox4);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnSetState);
            this.Controls.Add(this.btnDelIno);
            this.Controls.Add(this.btnGetInfo);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnSetInfo);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.btnAlloc);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.btnGetState);
            this.Name = "formPRJ";
            this.Text = "formPRJ";
            this.Load += new System.EventHandler(this.formPRJ_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formPRJ_FormClosing);
            this.groupBox1.ResumeLayout(false);
            this.groupBox5.ResumeLayout(false);
            this.groupBox5.PerformLayout();
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.gbS16F5.ResumeLayout(false);
            this.gbS16F5.PerformLayout();
            this.gbS16Fx.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
