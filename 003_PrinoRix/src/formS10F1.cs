/*
 * Builds and sends terminal text messages for one equipment id. It can send a single line with a
 * terminal id through S10F1 or S10F3, or a list of up to 32 collected lines through S10F5. Each
 * send reads the main form's send mode: mode 0 passes a static callback and a tag number, and the
 * callback logs the result. Other modes call send_wait and log the return code and the acknowledge
 * in place. A two-second timer can repeat the S10F3 send. Closing the form disposes the message
 * objects and releases this form's slot in the main form's tables.
 */
using System;
using System.Windows.Forms;
using System.Threading;

using ObdeLia;
using DshDgvLib;

namespace PrinoRix {
    public partial class formS10F1 : Form {
        // S10F1/S10F3 message type class
        private DshTermMsg t_info = new DshTermMsg();
        /// <summary>
        /// tm_info holds the multi-line S10F5 payload and is rebuilt from txt_list on every S10F5
        /// send.
        /// </summary>
        private DshTermMultiMsg tm_info = new DshTermMultiMsg();
        // S10F5 text message
        private int txt_count = 0;
        /// <summary>
        /// Only the first txt_count entries count; btnAdd stops accepting lines once all 32 slots
        /// are used.
        /// </summary>
        private String[] txt_list = new String[32];
        // eqpt id
        public int eqid = 0;
        // 親Formのインスタンス参照
        private formMain fm;
        // callback
        static PrilavelCallback.callback_s10f1 cback_s10f1 = new PrilavelCallback.callback_s10f1(callback_s10f1);
        /// <summary>
        /// The callback delegates live in static fields, so the same delegate objects stay
        /// referenced while the class is loaded, whichever form instance started the send.
        /// </summary>
        static PrilavelCallback.callback_s10f3 cback_s10f3 = new PrilavelCallback.callback_s10f3(callback_s10f3);
        static PrilavelCallback.callback_s10f5 cback_s10f5 = new PrilavelCallback.callback_s10f5(callback_s10f5);
        // protocol sequence acknowledge .. ack10: S10F2ACK 
        static int ackc10 = 0;

        //
        public formS10F1() {
            InitializeComponent();
        }

        //
        private void formS10F1_Load(object sender, EventArgs e) {
            // The main form comes from the static formMain.fm, and this form is placed at the top
            // of the screen just right of the main window.
            fm = formMain.fm;
            //
            this.Top = 0;
            this.Left = fm.Left + fm.Width;
            //
            if(fm.ck_equip()) { 
                btnAdd.Enabled = false;
                btnErase.Enabled = false;
                btnSendS10F3.Enabled = false;
                btnSendS10F5.Enabled = false;
                btnDisable.Enabled = false;
                btnEnable.Enabled = false;
            } else {
                btnSendS10F1.Enabled = false;
            }
            //
            cbTid.SelectedIndex = 0;
            // Load replaces the designer's default text and empties the S10F5 list, so each opened
            // form starts with no collected lines.
            txtMsg.Text = "This is a sample text.";
            txt_count = 0;
            txtMsgs.Clear();
        }

        //
        private void btnCancel_Click(object sender, EventArgs e) {
            Close();
        }

        private void formS10F1_FormClosing(object sender, FormClosingEventArgs e) {
            // Runs on every close path, btnCancel included: disposes both message objects, clears
            // this form's entry in formid.fS10F1 so a new one can be opened for eqid, re-enables
            // the main form's button and resets form id 14 for eqid.
            t_info.Dispose();
            tm_info.Dispose();
            formid.fS10F1[eqid] = null;
            formMain.fm.btnTermMsg.Enabled = true;
            class_form_info.reset_form_info(eqid, 14);  // FORM_ID_S10F3
        }

        // log
        static void OutLog(string str) {
            DshLog.log(str + "\n");
        }

        private void btnSend_Click(object sender, EventArgs e) {
            // The terminal id is the combo index plus one, so item "1" at index 0 gives 1; with
            // nothing selected the index is -1 and the id becomes 0.
            t_info.set_info(cbTid.SelectedIndex + 1, txtMsg.Text);
            DshS10F1Send s10f1_info = new DshS10F1Send(eqid, ref t_info);
            //
            int rc;
            if(formMain.fm.get_send_mode() == 0) {
                // 1001 is passed as upara, the value handed back to the callback; S10F3 and S10F5
                // use 1003 and 1005.
                rc = s10f1_info.send_s10f1(ref ackc10, cback_s10f1, 1001);
                OutLog("  s10f1_info.send_s10f1() ei = " + rc);
                OutLog("    [text] = " + txtMsg.Text);
                formMain.fm.CrLf();
            } else {
                // send_wait writes the acknowledge into the static ackc10, which is logged only
                // when rc is 0.
                rc = s10f1_info.send_wait(ref ackc10);
                OutLog("  S10F1 send_wait() ei = " + rc);
                if(rc == 0) {
                    OutLog("    ackc10 = " + ackc10);
                    OutLog("    [text] = " + txtMsg.Text);
                }
            }
        }
        //
        static int callback_s10f1(int eqid, int end_status, ref  int ackc10, uint upara) {
            //
            OutLog("  ! callback_s10f1()  end_status = " + end_status + "\n");
            // ackc10 is logged only for end_status 0; other statuses log just the status.
            if(end_status== 0) {
                OutLog("                      ackc10     = " + ackc10 + "\n");
            }
            return 0;
        }

        //
        private void btnSendS10F3_Click(object sender, EventArgs e) {
            t_info.set_info(cbTid.SelectedIndex + 1, txtMsg.Text);
            //
            if(formMain.fm.get_send_mode() == 1) {
                // In mode 1 the blocking send runs on a worker thread with its own copy of the
                // message, text and ack, so the UI thread may change or dispose its fields.
                DshTermMsg th_info = new DshTermMsg(cbTid.SelectedIndex + 1, txtMsg.Text);
                // The thread is started and not joined, so the click returns at once and results
                // appear only in the log.
                Thread th = new Thread(() => s10f3_thread(th_info));
                th.Start();
            } else {
                DshS10F3Send s10f3_info = new DshS10F3Send(eqid, t_info);
                // Every send mode other than 1, mode 0 included, takes this callback path with tag
                // 1003.
                int rc = s10f3_info.send_s10f3(ref ackc10, cback_s10f3, 1003);
                OutLog("  s10f3_class.send_s10f3() ei = " + rc);
                OutLog("    [text] = " + txtMsg.Text);
                formMain.fm.CrLf();
            }
        }
        //
        void s10f3_thread(DshTermMsg info) {
            DshS10F3Send s10f3_info = new DshS10F3Send(eqid, info);
            int ack = 0;
            // ack is a local rather than the shared static ackc10, so thread sends and UI sends do
            // not write the same variable.
            int rc = s10f3_info.send_wait(ref ack);
            OutLog("  S10F3 send_wait() ei = " + rc);
            if(rc == 0) {
                OutLog("    ackc10 = " + ack);
                OutLog("    [text] = " + info.text);
            }
            // The worker disposes its own copy once the send and logging are done.
            info.Dispose();
        }
        //
        static int callback_s10f3(int eqid, int end_status, ref int ackc10, uint upara) { 
            OutLog("  ! callback_s10f3()  end_status = " + end_status + "\n");
            if(end_status == 0) {
                OutLog("                      ackc10     = " + ackc10 + "\n");
            }
            return 0;
        }
        //
        static int t_count = 0;
        //

        private void btnAdd_Click(object sender, EventArgs e) {
            // Past 32 lines the click is ignored; the text box and the array stay in step because
            // both are appended only after this check.
            if(txt_count >= txt_list.Length) return;
            txt_list[txt_count++] = txtMsg.Text;
            txtMsgs.Text = txtMsgs.Text + txtMsg.Text + "\r\n";
        }

        private void btnErase_Click(object sender, EventArgs e) {
            // Only the count is reset; old strings stay in txt_list but are never read, because
            // every reader stops at txt_count.
            txt_count = 0;
            txtMsgs.Clear();
        }

        private void btnSendS10F5_Click(object sender, EventArgs e) {
            tm_info.tid = cbTid.SelectedIndex + 1;
            // add text
            tm_info.clear();
            // Example: after three Add clicks and no Erase, entries 0 to 2 are added to tm_info in
            // that order; with txt_count 0 nothing is added.
            for(int i = 0; i < txt_count; i++) { 
                 tm_info.add(txt_list[i]);
            }
            DshS10F5Send s10f5_info = new DshS10F5Send(eqid, tm_info);
            int rc;
            if(formMain.fm.get_send_mode() == 0) {
                rc = s10f5_info.send_s10f5(ref ackc10, cback_s10f5, 1005);
                OutLog("  s10f5_info.send_s10f5() ei = " + rc);
                OutLog("    [text] = ");
                for(int i = 0; i < txt_count; i++) OutLog("      " + txt_list[i]);
                formMain.fm.CrLf();
            }
            else {
                // Here the collected lines are logged only when send_wait returns 0, while the
                // mode 0 branch logs them whatever rc is.
                rc = s10f5_info.send_wait(ref ackc10);
                OutLog("  S10F5 send_wait() ei = " + rc);
                if(rc == 0) {
                    OutLog("    ackc10 = " + ackc10);
                    OutLog("    [text] = ");
                    for(int i = 0; i < txt_count; i++) OutLog("      " + txt_list[i]);
                    formMain.fm.CrLf();
                }
            }
        }
        //
        static int callback_s10f5(int eqid, int end_status, ref  int ackc10, uint upara) {
            //
            OutLog("  ! callback_s10f5()  end_status = " + end_status + "\n");
            if(end_status == 0) {
                OutLog("                      ackc10     = " + ackc10 + "\n");
            }
            return 0;
        }        
        //
        private void btnDisable_Click(object sender, EventArgs e) {
            // Stopping the timer swaps which of the two continuous-send buttons is active.
            timer1.Enabled = false;
            btnEnable.Enabled = true;
            btnDisable.Enabled = false;
        }

        private void btnEnable_Click(object sender, EventArgs e) {
            t_count = 0;
            // t_count restarts at 0 for each run, and the first send happens one 2000 ms interval
            // after the click.
            timer1.Interval = 2000;
            timer1.Enabled = true;
            btnEnable.Enabled = false;
            btnDisable.Enabled = true;
        }

        private void timer1_Tick(object sender, EventArgs e) {
            // The timer is stopped while the send runs and started again afterwards, which
            // restarts the interval, so the next tick comes a full 2 s after this send returns.
            timer1.Enabled = false;
            t_count++;
            txtCount.Text = t_count.ToString();
            OutLog("**?? timer1_Tick()");
            btnSendS10F3_Click(sender, e);
             timer1.Enabled = true;
        }
    }
}
