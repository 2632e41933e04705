/*
 * Provides a window for working with one equipment connection's process programs, selected by
 * eqid: it lists, allocates, reads, updates and deletes program IDs through a ProcessProgram
 * object, and sends the Stream 7 requests S7F1, S7F3, S7F5, S7F17, S7F19, S7F27 and S7F29. The
 * Load handler must run first, because it creates pp_class and fills the ID arrays and combo box
 * that every button handler reads through get_id. Each send handler checks formMain's send mode:
 * mode 0 starts an asynchronous send whose static callback logs the outcome later, and any other
 * mode blocks in send_wait and logs the result at once. The reply fields ackc7, ppgnt and dummy
 * are static, so all open instances of this form share them.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ObdeLia;

namespace PrinoRix {
    /// <summary>
    /// Summary description for formPP.
    /// </summary>
    public class formPP : Form{
        /// <summary>
        /// Static, so every open formPP writes its acknowledge codes into this one field, both in
        /// blocking sends and in the ref passed to asynchronous sends.
        /// </summary>
        private static int ackc7 = 0;
        /// <summary>
        /// Capacity of id_list and name_list, and the limit handed to get_id_list so it never fills
        /// past the arrays.
        /// </summary>
        private const int MAX_ID = 256;
        /// <summary>
        /// Public and read in formPP_Load, so whoever creates the form must set it before the form
        /// is shown; it also indexes formid.fPP when the form closes.
        /// </summary>
        public int eqid;
        private formMain fm;
        /// <summary>
        /// Parallel to name_list: index i in both arrays describes the same program, and only the
        /// first id_count entries are valid.
        /// </summary>
        private string[] id_list = new string[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        private int id_count;
        /// <summary>
        /// Created in formPP_Load and disposed in formPP_FormClosing; every PP button works on this
        /// one instance, so a get() in one handler leaves its data in place for later handlers.
        /// </summary>
        private ProcessProgram pp_class;
        /// <summary>
        /// One list reused for every S7F19 send, in both send modes.
        /// </summary>
        private PrilavelStrList str_list = new PrilavelStrList();

        /// <summary>
        /// Static fields hold one delegate per callback for the life of the process, so every
        /// asynchronous send of a message passes the same delegate object.
        /// </summary>
        private static PrilavelCallback.callback_s7f1 cback_s7f1 = new PrilavelCallback.callback_s7f1(callback_S7F1);
        private static PrilavelCallback.callback_s7f3 cback_s7f3 = new PrilavelCallback.callback_s7f3(callback_S7F3);
        private static PrilavelCallback.callback_s7f5 cback_s7f5 = new PrilavelCallback.callback_s7f5(callback_S7F5);
        private static PrilavelCallback.callback_s7f17 cback_s7f17 = new PrilavelCallback.callback_s7f17(callback_S7F17);
        private static PrilavelCallback.callback_s7f19 cback_s7f19 = new PrilavelCallback.callback_s7f19(callback_S7F19);
        /// <summary>
        /// Only used as the ref argument of the asynchronous S7F27 send; nothing here reads it.
        /// </summary>
        private static int dummy = 0;
        private static PrilavelCallback.callback_s7f27 cback_s7f27 = new PrilavelCallback.callback_s7f27(callback_S7F27);
        private static int ppgnt = 0;
        private static PrilavelCallback.callback_s7f29 cback_s7f29 = new PrilavelCallback.callback_s7f29(callback_S7F29);

        internal System.Windows.Forms.TextBox txtState;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.Button btnSendS7F5;
        internal System.Windows.Forms.Button btnSendS7F3;
        internal System.Windows.Forms.Button btnGetState;
        internal System.Windows.Forms.Button btnSetState;
        internal System.Windows.Forms.Button btnDelIno;
        internal System.Windows.Forms.Button btnGetInfo;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnSetInfo;
        internal System.Windows.Forms.Button btnGetList;
        internal System.Windows.Forms.TextBox txtPpbody;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Button btnAlloc;
        internal System.Windows.Forms.Button btnSendS7F19;
        internal System.Windows.Forms.Button btnSendS7F29;
        internal System.Windows.Forms.Button btnSendS7F27;
        internal System.Windows.Forms.Button btnSendS7F1;
        internal System.Windows.Forms.TextBox txtLength;
        internal System.Windows.Forms.Label label3;
        private System.Windows.Forms.GroupBox gbS7F17;
        internal System.Windows.Forms.Button btnAdd;
        internal System.Windows.Forms.Button btnReset;
        private System.Windows.Forms.ListBox lstId;
        internal System.Windows.Forms.Button btnSendS7F17;

        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.Label label6;
        internal System.Windows.Forms.Label label7;
        internal System.Windows.Forms.Label label8;
        internal System.Windows.Forms.Label labS7F29;
        internal System.Windows.Forms.Label labS7F27;
        private System.ComponentModel.IContainer components = null;

        public formPP() {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }


        /// <summary>
        /// Places the form at the top of the screen, right of the main form: a main form at Left
        /// 100 with Width 400 puts this one at Left 500.
        /// </summary>
        private void formPP_Load(object sender, EventArgs e) {
            fm = formMain.fm;
            this.Top = 0;
            this.Left = fm.Left + fm.Width;
            // When ck_equip() is true, the S7F19 button and the S7F17 group are disabled;
            // otherwise the S7F27 and S7F29 controls are, so only one set of those requests is
            // ever usable.
            if (fm.ck_equip()) {
                btnSendS7F19.Enabled = false;
                gbS7F17.Enabled = false;
            } else {
                labS7F27.Enabled = false;
                labS7F29.Enabled = false;
                btnSendS7F27.Enabled = false;
                btnSendS7F29.Enabled = false;
            }
            // Must come before setup_list, which reads the ID list through pp_class.
            pp_class = new ProcessProgram(eqid);
            setup_list();
            lstId.Items.Clear();
            return;
        }

        /// <summary>
        /// Empties this equipment's slot in formid.fPP and re-enables the main form's btnPp, then
        /// releases pp_class, which formPP_Load created.
        /// </summary>
        private void formPP_FormClosing(object sender, FormClosingEventArgs e) {
            formid.fPP[eqid] = null;
            formMain.fm.btnPp.Enabled = true;
            pp_class.Dispose();
        }

        private void btnQuit_Click(object sender, EventArgs e) {
            Close();
            return;
        }

        /// <summary>
        /// Reloads both arrays from pp_class and rebuilds the combo box; with no IDs the box shows
        /// "----" and get_id blocks every ID-based action, otherwise the first ID is selected.
        /// </summary>
        private void setup_list() {
            //  get pp id
            id_count = pp_class.get_id_list(id_list,name_list,MAX_ID);
            cbId.Items.Clear();
            cbId.Text = "----";
            if( id_count > 0) {
                for(int i=0;i<id_count;i++) {
                    cbId.Items.Add(id_list[i]);
                }
                cbId.SelectedIndex = 0;
            }
            return;
        }

        private void OutLog(string str) {
            DshLog.log(str+"\n");
            return;
        }

        /// <summary>
        /// Returns "" when the list is empty, and every caller returns early on ""; otherwise it
        /// returns the combo box text, which may be text the user typed rather than a listed ID.
        /// </summary>
        private string get_id() {
            if( id_count == 0 ) {
                OutLog("  !! no PPID");
                return "";
            }
            return cbId.Text;
        }

        private void disp_pp_class() {
            PrinoRix.disp_pp_info.disp_DshPP(ref pp_class);
        }

        /// <summary>
        /// Passes its own parameter by ref, so if disp_DshPP reassigns the ref, the parameter
        /// changes, not pp_class.
        /// </summary>
        private void disp_pp_class(ProcessProgram info) {
            PrinoRix.disp_pp_info.disp_DshPP(ref info);
        }

        /// <summary>
        /// Refreshes the list before logging, so the log matches the current state; two IDs A and B
        /// log as "0. A" and "1. B".
        /// </summary>
        private void btnGetList_Click(object sender, EventArgs e) {
            setup_list();
            OutLog("----- PPID list -----");
            OutLog("    count = "+id_count);
            for(int i=0;i<id_count;i++) {
                OutLog("      "+i+". "+id_list[i]);
            }
            OutLog("");
            return;
        }

        private void btnAlloc_Click(object sender, EventArgs e) {
            string str = "";
            // The dialog fills str by ref, and only a return of 0 goes on to allocate.
            int ei = PrinoRix.dlg_id.DlgBox("Allocate PPID ","AllocateするRCPIDを入力してください。","PPID001",ref str);
            if( ei == 0 ) {
                // The result is logged but not checked; after the refresh the new ID is selected
                // only if it now appears in the list, otherwise the first ID stays selected.
                ei = pp_class.alloc_id(str);
                OutLog("  pp_class.alloc_id() ei = "+ei);
                setup_list();
                for(int i=0;i<id_count;i++) {
                    if(id_list[i] == str) {
                        cbId.SelectedIndex = i;
                        break;
                    }
                }
            }
        }

        private void btnSetInfo_Click(object sender, EventArgs e) {
            string id = get_id();
            if( id == "") return;
            // No ID is passed to set(). The selected ID is loaded first, so set() stores it
            // together with the typed body.
            if( pp_class.get(id) < 0) {
                OutLog("  ?? "+id+" not found");
                return;
            }
            // Only the in-memory body changes here; set() then stores it under the ID loaded by
            // get(id).
            pp_class.ppbody = txtPpbody.Text;
            int ei = pp_class.set();
            OutLog("  pp_class.set()  ei="+ei);
            disp_pp_class(pp_class);
        }

        private void btnGetInfo_Click(object sender, EventArgs e) {
            string id = get_id();
            if( id == "") return;
            int ei = pp_class.get(id);
            OutLog("  pp_class.get() ei = "+ei);
            // Only a return of 0 displays the data; any other value is just logged.
            if( ei == 0 ) {
                disp_pp_class(pp_class);
            }
        }

        private void btnDelIno_Click(object sender, EventArgs e) {
            string id = get_id();
            if( id == "") return;
            int ei = pp_class.delete(id);
            OutLog("  pp_class.delete() ei = "+ei);
            // Refreshes so the deleted ID no longer appears; deleting the last ID leaves "----"
            // and blocks later ID-based buttons.
            setup_list();
        }

        private void btnSetState_Click(object sender, EventArgs e) {
            string id = get_id();
            if( id == "" ) return;
            // Sets the state of whatever program pp_class holds; the selected ID is only checked
            // for being non-empty. Convert.ToInt32 throws FormatException on non-numeric text.
            pp_class.state = Convert.ToInt32(txtState.Text);
        }

        private void btnGetState_Click(object sender, EventArgs e) {
            string id = get_id();
            if( id == "" ) return;
            int state = pp_class.state;
            OutLog("                    state = "+state);
        }

        private void btnSendS7F1_Click(object sender, EventArgs e) {
            string id = get_id();
            if( id == "" ) return;
            // Convert.ToUInt32 throws on non-numeric or negative text such as "-1"; the box starts
            // at "2000".
            uint length = Convert.ToUInt32(txtLength.Text);
            PrilavelS7F1Send s7f1_class = new PrilavelS7F1Send(eqid);
            int ei;
            // In mode 0 the result arrives later through callback_S7F1 and only the start status
            // is logged; otherwise send_wait blocks and ackc7 is logged only when ei is 0.
            if(fm.get_send_mode() == 0) {
                ei = s7f1_class.send(id,length,ref ackc7,cback_s7f1,701);
                OutLog("  s7f1_class.send() ei = "+ei);
            } else {
                ei = s7f1_class.send_wait(id,length,ref ackc7);
                OutLog("  S7F1 send_wait() ei = "+ei);
                if(ei == 0) {
                    OutLog("    ackc7 = "+ackc7);
                }
            }
        }

        

        /// <summary>
        /// Static, so it matches the delegate without a form instance, and it therefore logs
        /// through DshLog directly instead of OutLog; it always returns 0.
        /// </summary>
        private static int callback_S7F1(Int32 eqid,Int32 end_status,ref Int32 ackc7,UInt32 upara) {
            DshLog.log("  ! send s7f1 Callback() end_status = "+end_status+"\n");
            if(end_status == 0) {
                DshLog.log("     ackc7 = "+ackc7+"\n");
            }
            return(0);
        }

        private void btnSendS7F3_Click(object sender, EventArgs e) {
            string id = get_id();
            if(id  == "") return;
     //  search body
            if( pp_class.get(id) < 0) {
                OutLog("  ?? "+id+" not found");
                return;
            }
            // Built from pp_class by ref, so it sends whatever the last get() left there.
            PrilavelS7F3Send s7f3_class = new PrilavelS7F3Send(eqid,ref pp_class);
            int ei;
            if(fm.get_send_mode() == 0) {
                ei = s7f3_class.send(ref ackc7,cback_s7f3,703);
                OutLog("  s7f3_class.send() ei = "+ei);
            } else {
                ei = s7f3_class.send_wait(ref ackc7);
                OutLog("  S7F3 send_wait() ei = "+ei);
                if(ei == 0) {
                    OutLog("    ackc7 = "+ackc7);
                }
            }
        }

        private static int callback_S7F3(Int32 eqid,Int32 end_status,ref Int32 ackc7,UInt32 upara) {
            DshLog.log("  ! send s7f3 Callback() end_status = "+end_status+"\n");
            if(end_status == 0) {
                DshLog.log("     ackc7 = "+ackc7+"\n");
            }
            return(0);
        }

        private void btnSendS7F5_Click(object sender, EventArgs e) {
            string id = get_id();
            if( id == "" ) return;
            PrilavelS7F5Send s7f5_class = new PrilavelS7F5Send(eqid,id);
            int ei;
            if(fm.get_send_mode() == 0) {
                ei = s7f5_class.send(id,ref pp_class,cback_s7f5,705);
                OutLog("  s7f5_class.send() ei = "+ei);
            } else {
                // A successful blocking send fills pp_class, which is then displayed; in mode 0
                // the callback displays its own info argument instead.
                ei = s7f5_class.send_wait(ref pp_class);
                OutLog("  S7F5 send_wait() ei = "+ei);
                if(ei == 0) {
                    disp_pp_info.disp_DshPP(ref pp_class);
                }
            }
        }

        /// <summary>
        /// Shows the received program only when end_status is 0 and always returns 0.
        /// </summary>
        private static int callback_S7F5(Int32 eqid,Int32 end_status,ref ProcessProgram info,UInt32 upara) {
            DshLog.log("  ! s7f5_send callback() end_status = "+end_status+"\n");
            if(end_status == 0) {
                disp_pp_info.disp_DshPP(ref info);
            }
            return(0);
        }

        private void btnReset_Click(object sender, EventArgs e) {
            // Clears only the pending S7F17 ID list; nothing is sent or deleted here.
            lstId.Items.Clear();
        }

        private void btnAdd_Click(object sender, EventArgs e) {
            string id = get_id();
            if( id == "" ) return;
            // Duplicates are not filtered, so adding the same ID twice puts it in the request
            // twice.
            lstId.Items.Add(id);
        }

        private void btnSendS7F17_Click(object sender, EventArgs e) {
            PrilavelS7F17Send s7f17_class = new PrilavelS7F17Send(eqid);
            // Every listed ID goes into the request as its own PPID, in order. An empty list sends
            // an empty list.
            int count = lstId.Items.Count;
            for(int i=0;i<count;i++) {
                s7f17_class.add_ppid(lstId.Items[i].ToString());
            }
            int ei;
            if(fm.get_send_mode() == 0 ) {
                ei = s7f17_class.send(ref ackc7,cback_s7f17,717);
                OutLog("  s3f17_class.send() ei = "+ei);
            } else {
                ei = s7f17_class.send_wait(ref ackc7);
                OutLog("  S7F17 send_wait() ei = "+ei);
                if(ei == 0) {
                    OutLog("    ackc7 = "+ackc7);
                }
            }
            return;
        }

        private static int callback_S7F17(Int32 eqid,Int32 end_status,ref Int32 ackc7,UInt32 upara) {
            DshLog.log("  ! send s7f17 Callback() end_status = "+end_status+"\n");
            if(end_status == 0) {
                DshLog.log("     ackc7 = "+ackc7+"\n");
            }
            return(0);
        }

        private void btnSendS7F19_Click(object sender, EventArgs e) {
            PrilavelS7F19Send s7f19_class = new PrilavelS7F19Send(eqid);
            int ei;
            if(fm.get_send_mode() == 0) {
                // The same str_list field receives the reply in both modes; only the blocking path
                // displays it here.
                ei = s7f19_class.send(ref str_list,cback_s7f19,719);
                OutLog("  s7f19_class.send() ei = "+ei);
            } else {
                ei = s7f19_class.send_wait(ref str_list);
                OutLog("  S7F19 send_wait() ei = "+ei);
                if(ei == 0) {
                    disp_pp_info.disp_DshStrList(ref str_list);
                }
            }
        }

        /// <summary>
        /// Displays the received list only on end_status 0 and always returns 0.
        /// </summary>
        private static int callback_S7F19(Int32 eqid,Int32 end_status,ref PrilavelStrList info,UInt32 upara) {
            DshLog.log("  ! s7f19_send callback() end_status = "+end_status+"\n");
            if(end_status == 0) {
                disp_pp_info.disp_DshStrList(ref info);
            }
            return(0);
        }

        private void btnSendS7F27_Click(object sender, EventArgs e) {
            string id = get_id();
            if( id == "" ) return;
            PrilavelPVSList pvs = new PrilavelPVSList(id);
            // Builds three fixed entries: i = 0 gives add(0, 1, "0"), i = 1 gives add(1, 2, "1"),
            // i = 2 gives add(2, 3, "2"), all under the selected ID.
            for(int i=0;i<3;i++) {
                pvs.add(i,i+1,i.ToString());
            }
            PrilavelS7F27Send s7f27_class = new PrilavelS7F27Send(eqid);
            int ei;
            if(fm.get_send_mode() == 0) {
                ei = s7f27_class.send(ref pvs,ref dummy,cback_s7f27,727);
                OutLog("  s7f27_class.send() ei = "+ei);
            } else {
                // The blocking path has no acknowledge value to report, so only ei is logged.
                ei = s7f27_class.send_wait(ref pvs);
                OutLog("  S7F27 send_wait() ei = "+ei);
            }
        }

        /// <summary>
        /// Unlike the other callbacks it receives no reply value, so it logs only end_status, and
        /// it returns 0.
        /// </summary>
        private static int callback_S7F27(Int32 eqid,Int32 end_status,UInt32 upara) {
            DshLog.log("  ! send s7f27 Callback() end_status = "+end_status+"\n");
            return(0);
        }

        private void btnSendS7F29_Click(object sender, EventArgs e) {
            // Needs no PPID, only the length from txtLength, which is parsed the same way as for
            // S7F1.
            uint length = Convert.ToUInt32(txtLength.Text);
            PrilavelS7F29Send s7f29_class = new PrilavelS7F29Send(eqid);
            int ei;
            if(fm.get_send_mode() == 0) {
                ei = s7f29_class.send(length,ref ppgnt,cback_s7f29,729);
                OutLog("  s7f29_class.send() ei = "+ei);
            } else {
                ei = s7f29_class.send_wait(length,ref ppgnt);
                OutLog("  S7F29 send_wait() ei = "+ei);
                if(ei == 0) {
                    // ppgnt is static, so this logs the value written by this send_wait call into
                    // the shared field.
                    OutLog("    ppgnt = "+ppgnt);
                }
            }
        }

        /// <summary>
        /// Logs ppgnt only when end_status is 0 and always returns 0.
        /// </summary>
        private static int callback_S7F29(Int32 eqid,Int32 end_status,ref Int32 ppgnt,UInt32 upara) {
            DshLog.log("  ! send s7f29 Callback() end_status = "+end_status+"\n");
            if(end_status == 0) {
                DshLog.log("     ppgnt = "+ppgnt+"\n");
            }
            return(0);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing ) {
            // components is disposed only on an explicit Dispose, not during finalization, and
            // only if it was ever created.
            if( disposing ) {
                if( components != null ) {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

		#region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.txtState = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.btnSendS7F5 = new System.Windows.Forms.Button();
            this.btnSendS7F3 = new System.Windows.Forms.Button();
            this.btnGetState = new System.Windows.Forms.Button();
            this.btnSetState = new System.Windows.Forms.Button();
            this.btnDelIno = new System.Windows.Forms.Button();
            this.btnGetInfo = new System.Windows.Forms.Button();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnSetInfo = new System.Windows.Forms.Button();
            this.btnGetList = new System.Windows.Forms.Button();
            this.txtPpbody = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.btnAlloc = new System.Windows.Forms.Button();
            this.btnSendS7F19 = new System.Windows.Forms.Button();
            this.btnSendS7F29 = new System.Windows.Forms.Button();
            this.btnSendS7F27 = new System.Windows.Forms.Button();
            this.btnSendS7F1 = new System.Windows.Forms.Button();
            this.txtLength = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.gbS7F17 = new System.Windows.Forms.GroupBox();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnReset = new System.Windows.Forms.Button();
            this.lstId = new System.Windows.Forms.ListBox();
            this.btnSendS7F17 = new System.Windows.Forms.Button();
            this.label5 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.labS7F29 = new System.Windows.Forms.Label();
            this.labS7F27 = new System.Windows.Forms.Label();
            this.gbS7F17.SuspendLayout();
            this.SuspendLayout();
            // 
            // txtState
            // 
            this.txtState.Location = new System.Drawing.Point(120, 162);
            this.txtState.Name = "txtState";
            this.txtState.Size = new System.Drawing.Size(32, 19);
            this.txtState.TabIndex = 124;
            this.txtState.Text = "0";
            this.txtState.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(118, 143);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(40, 16);
            this.label4.TabIndex = 123;
            this.label4.Text = "state";
            // 
            // btnSendS7F5
            // 
            this.btnSendS7F5.Location = new System.Drawing.Point(128, 277);
            this.btnSendS7F5.Name = "btnSendS7F5";
            this.btnSendS7F5.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F5.TabIndex = 120;
            this.btnSendS7F5.Text = "S7F5送信";
            this.btnSendS7F5.Click += new System.EventHandler(this.btnSendS7F5_Click);
            // 
            // btnSendS7F3
            // 
            this.btnSendS7F3.Location = new System.Drawing.Point(8, 277);
            this.btnSendS7F3.Name = "btnSendS7F3";
            this.btnSendS7F3.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F3.TabIndex = 119;
            this.btnSendS7F3.Text = "S7F3送信";
            this.btnSendS7F3.Click += new System.EventHandler(this.btnSendS7F3_Click);
            // 
            // btnGetState
            // 
            this.btnGetState.Location = new System.Drawing.Point(8, 187);
            this.btnGetState.Name = "btnGetState";
            this.btnGetState.Size = new System.Drawing.Size(104, 23);
            this.btnGetState.TabIndex = 115;
            this.btnGetState.Text = "State取得";
            this.btnGetState.Click += new System.EventHandler(this.btnGetState_Click);
            // 
            // btnSetState
            // 
            this.btnSetState.Location = new System.Drawing.Point(8, 158);
            this.btnSetState.Name = "btnSetState";
            this.btnSetState.Size = new System.Drawing.Size(104, 23);
            this.btnSetState.TabIndex = 113;
            this.btnSetState.Text = "State設定";
            this.btnSetState.Click += new System.EventHandler(this.btnSetState_Click);
            // 
            // btnDelIno
            // 
            this.btnDelIno.Location = new System.Drawing.Point(8, 129);
            this.btnDelIno.Name = "btnDelIno";
            this.btnDelIno.Size = new System.Drawing.Size(104, 23);
            this.btnDelIno.TabIndex = 111;
            this.btnDelIno.Text = "PPID削除";
            this.btnDelIno.Click += new System.EventHandler(this.btnDelIno_Click);
            // 
            // btnGetInfo
            // 
            this.btnGetInfo.Location = new System.Drawing.Point(128, 100);
            this.btnGetInfo.Name = "btnGetInfo";
            this.btnGetInfo.Size = new System.Drawing.Size(104, 23);
            this.btnGetInfo.TabIndex = 109;
            this.btnGetInfo.Text = "PP情報取得";
            this.btnGetInfo.Click += new System.EventHandler(this.btnGetInfo_Click);
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(185, 520);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(51, 23);
            this.btnQuit.TabIndex = 107;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnSetInfo
            // 
            this.btnSetInfo.Location = new System.Drawing.Point(8, 100);
            this.btnSetInfo.Name = "btnSetInfo";
            this.btnSetInfo.Size = new System.Drawing.Size(104, 23);
            this.btnSetInfo.TabIndex = 105;
            this.btnSetInfo.Text = "PP情報設定";
            this.btnSetInfo.Click += new System.EventHandler(this.btnSetInfo_Click);
            // 
            // btnGetList
            // 
            this.btnGetList.Location = new System.Drawing.Point(128, 71);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new System.Drawing.Size(104, 23);
            this.btnGetList.TabIndex = 104;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
            // 
            // txtPpbody
            // 
            this.txtPpbody.Location = new System.Drawing.Point(70, 39);
            this.txtPpbody.Name = "txtPpbody";
            this.txtPpbody.Size = new System.Drawing.Size(168, 19);
            this.txtPpbody.TabIndex = 103;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(2, 39);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(73, 19);
            this.label2.TabIndex = 102;
            this.label2.Text = "ppbody入力";
            // 
            // cbId
            // 
            this.cbId.Location = new System.Drawing.Point(70, 7);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(168, 20);
            this.cbId.TabIndex = 101;
            this.cbId.Text = "comboBox1";
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 7);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(56, 16);
            this.label1.TabIndex = 100;
            this.label1.Text = "PPID選択";
            // 
            // btnAlloc
            // 
            this.btnAlloc.Location = new System.Drawing.Point(8, 71);
            this.btnAlloc.Name = "btnAlloc";
            this.btnAlloc.Size = new System.Drawing.Size(104, 23);
            this.btnAlloc.TabIndex = 125;
            this.btnAlloc.Text = "新規ID割り当て";
            this.btnAlloc.Click += new System.EventHandler(this.btnAlloc_Click);
            // 
            // btnSendS7F19
            // 
            this.btnSendS7F19.Location = new System.Drawing.Point(128, 319);
            this.btnSendS7F19.Name = "btnSendS7F19";
            this.btnSendS7F19.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F19.TabIndex = 127;
            this.btnSendS7F19.Text = "S7F19送信";
            this.btnSendS7F19.Click += new System.EventHandler(this.btnSendS7F19_Click);
            // 
            // btnSendS7F29
            // 
            this.btnSendS7F29.Location = new System.Drawing.Point(128, 371);
            this.btnSendS7F29.Name = "btnSendS7F29";
            this.btnSendS7F29.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F29.TabIndex = 129;
            this.btnSendS7F29.Text = "S7F29送信";
            this.btnSendS7F29.Click += new System.EventHandler(this.btnSendS7F29_Click);
            // 
            // btnSendS7F27
            // 
            this.btnSendS7F27.Location = new System.Drawing.Point(8, 371);
            this.btnSendS7F27.Name = "btnSendS7F27";
            this.btnSendS7F27.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F27.TabIndex = 128;
            this.btnSendS7F27.Text = "S7F27送信";
            this.btnSendS7F27.Click += new System.EventHandler(this.btnSendS7F27_Click);
            // 
            // btnSendS7F1
            // 
            this.btnSendS7F1.Location = new System.Drawing.Point(8, 229);
            this.btnSendS7F1.Name = "btnSendS7F1";
            this.btnSendS7F1.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F1.TabIndex = 130;
            this.btnSendS7F1.Text = "S7F1送信";
            this.btnSendS7F1.Click += new System.EventHandler(this.btnSendS7F1_Click);
            // 
            // txtLength
            // 
            this.txtLength.Location = new System.Drawing.Point(120, 233);
            this.txtLength.Name = "txtLength";
            this.txtLength.Size = new System.Drawing.Size(48, 19);
            this.txtLength.TabIndex = 132;
            this.txtLength.Text = "2000";
            this.txtLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(125, 214);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(50, 16);
            this.label3.TabIndex = 131;
            this.label3.Text = "Length";
            // 
            // gbS7F17
            // 
            this.gbS7F17.Controls.Add(this.btnAdd);
            this.gbS7F17.Controls.Add(this.btnReset);
            this.gbS7F17.Controls.Add(this.lstId);
            this.gbS7F17.Controls.Add(this.btnSendS7F17);
            this.gbS7F17.Location = new System.Drawing.Point(2, 400);
            this.gbS7F17.Name = "gbS7F17";
            this.gbS7F17.Size = new System.Drawing.Size(234, 114);
            this.gbS7F17.TabIndex = 136;
            this.gbS7F17.TabStop = false;
            this.gbS7F17.Text = "PPID削除";
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(45, 47);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(65, 23);
            this.btnAdd.TabIndex = 139;
            this.btnAdd.Text = "ID追加";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnReset
            // 
            this.btnReset.Location = new System.Drawing.Point(45, 18);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(65, 23);
            this.btnReset.TabIndex = 138;
            this.btnReset.Text = "リセット";
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            // 
            // lstId
            // 
            this.lstId.FormattingEnabled = true;
            this.lstId.ItemHeight = 12;
            this.lstId.Location = new System.Drawing.Point(117, 18);
            this.lstId.Name = "lstId";
            this.lstId.Size = new System.Drawing.Size(104, 88);
            this.lstId.TabIndex = 137;
            // 
            // btnSendS7F17
            // 
            this.btnSendS7F17.Location = new System.Drawing.Point(6, 83);
            this.btnSendS7F17.Name = "btnSendS7F17";
            this.btnSendS7F17.Size = new System.Drawing.Size(104, 23);
            this.btnSendS7F17.TabIndex = 136;
            this.btnSendS7F17.Text = "S7F17送信";
            this.btnSendS7F17.Click += new System.EventHandler(this.btnSendS7F17_Click);
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(25, 214);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(87, 12);
            this.label5.TabIndex = 182;
            this.label5.Text = "load inquire";
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(25, 262);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(87, 12);
            this.label6.TabIndex = 183;
            this.label6.Text = "pp send";
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(140, 262);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(87, 12);
            this.label7.TabIndex = 184;
            this.label7.Text = "pp request";
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(140, 305);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(87, 12);
            this.label8.TabIndex = 185;
            this.label8.Text = "eepd request";
            // 
            // labS7F29
            // 
            this.labS7F29.Location = new System.Drawing.Point(140, 356);
            this.labS7F29.Name = "labS7F29";
            this.labS7F29.Size = new System.Drawing.Size(87, 12);
            this.labS7F29.TabIndex = 186;
            this.labS7F29.Text = "verification inq";
            // 
            // labS7F27
            // 
            this.labS7F27.Location = new System.Drawing.Point(25, 356);
            this.labS7F27.Name = "labS7F27";
            this.labS7F27.Size = new System.Drawing.Size(98, 12);
            this.labS7F27.TabIndex = 187;
            this.labS7F27.Text = "verification send";
            // 
            // formPP
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(245, 543);
            this.Controls.Add(this.labS7F27);
            this.Controls.Add(this.labS7F29);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.gbS7F17);
            this.Controls.Add(this.txtLength);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.btnSendS7F1);
            this.Controls.Add(this.btnSendS7F29);
            this.Controls.Add(this.btnSendS7F27);
            this.Controls.Add(this.btnSendS7F19);
            this.Controls.Add(this.btnAlloc);
            this.Controls.Add(this.txtState);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.btnSendS7F5);
            this.Controls.Add(this.btnSendS7F3);
            this.Controls.Add(this.btnGetState);
            this.Controls.Add(this.btnSetState);
            this.Controls.Add(this.btnDelIno);
            this.Controls.Add(this.btnGetInfo);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnSetInfo);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.txtPpbody);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.label1);
            this.Name = "formPP";
            this.Text = "formPP";
            this.Load += new System.EventHandler(this.formPP_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formPP_FormClosing);
            this.gbS7F17.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
		#endregion
    }
}
