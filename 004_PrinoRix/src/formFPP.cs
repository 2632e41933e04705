using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ObdeLia;

namespace PrinoRix
{
    public partial class formFPP : Form
    {
        public int eqid = 0;                // set by parent(FormMain)
        private formMain fm;
        private int id_count;               // number of id listed
        private const int MAX_ID = 256;
        private string[] id_list = new string[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        private PrilavelFPP fpp_class;
        /// <summary>
        /// Each S7F25 send replaces this with a new reply object; in non-blocking mode the callback
        /// disposes it.
        /// </summary>
        private static PrilavelFPP fpp_rsp;  // response information
        //----------------------------------------- s7f23
        private static int ackc7 = 0;
        private static PrilavelCallback.callback_s7f23 cback_s7f23 = new PrilavelCallback.callback_s7f23(callback_S7F23);
        private static PrilavelCallback.callback_s7f25 cback_s7f25 = new PrilavelCallback.callback_s7f25(callback_S7F25);

        public formFPP()
        {
            InitializeComponent();
        }

        private void formFPP_Load(object sender, EventArgs e)
        {
            this.Top = 0;                   // set window position
            fm = formMain.fm;
            this.Left = fm.Left + fm.Width;

            fpp_class = new PrilavelFPP(eqid);  // create new FPP class
            setup_list();
            cbBlock.SelectedIndex = 0;      // un-block mode
        }

        private void formFPP_FormClosing(object sender, FormClosingEventArgs e)
        {
            fpp_class.Dispose();            // dispose class
            fm.btnFpp.Enabled = true;       // allow btnFpp
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void setup_list()           // setup ID_list and name list
        {
            id_count = fpp_class.get_id_list(id_list, name_list, MAX_ID);
            cbId.Items.Clear();
            cbId.Text = "----";
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(id_list[i]);
                }
                cbId.SelectedIndex = 0;     // select 1st entry
            }
        }

        private void OutLog(string str)     // output log
        {
            formMain.fm.OutLog(str + "\n");
        }

        private void disp_fpp_class()
        {
            disp_fpp_info.disp_DshFPP(ref fpp_class);
            OutLog("");
        }

        //------------------------------------------  alloc new ID
        private void btnAlloc_Click(object sender, EventArgs e)
        {
            string dlg_id_str = "";
            if (dlg_id.DlgBox("Allocate FPPID ", "AllocateするFPPIDを入力してください。", "FPPID001", ref dlg_id_str) != 0) return;

            int ei = fpp_class.alloc_id(dlg_id_str);
            OutLog("  fpp_class.alloc_id() ei = " + ei.ToString());
            setup_list();
            for (int i = 0; i < id_count; i++)
            {
                if (id_list[i] == dlg_id_str)
                {
                    cbId.SelectedIndex = i;
                    return;
                }
            }
        }

        //-------------------------------------------  get id_list
        private void btnGetList_Click(object sender, EventArgs e)
        {
            OutLog("----- ID List ------");
            id_count = fpp_class.get_id_list(id_list, name_list, MAX_ID);
            if (id_count == 0)
            {
                OutLog("   No ID available");
            }
            else
            {
                for (int i = 0; i < id_count; i++)
                {
                    OutLog("   " + DshLib.LeftPad(i.ToString(), 3) + ". = " + id_list[i] + "\n");
                }
                setup_list();
            }
        }

        //------------------------------------------  set info to class
        private void btnSetInfo_Click(object sender, EventArgs e)
        {
            if (cbId.SelectedIndex < 0) return;
            fpp_class.id = id_list[cbId.SelectedIndex];
            int ei = set_fppinfo();
            if (ei != 0) return;
            ei = fpp_class.set();
            OutLog("  fpp_class.set()  ei=" + ei.ToString());
            disp_fpp_class();
        }

        /// <summary>
        /// Fills fpp_class from the text boxes: mdln, softrev and two command codes, CCODE-1 with an A
        /// and an I4 parameter, CCODE-2 with two A and a U4 parameter.
        /// </summary>
        private int set_fppinfo()
        {
            fpp_class.mdln = txtMdln.Text;
            fpp_class.softrev = txtSoftrev.Text;

            PrilavelCCode c1 = new PrilavelCCode(txtCcode_1.Text);
            c1.add_para(txtPpara_1_1.Text);
            IntPtr p = DshLib.StringToFormatData(txtPpara_1_2.Text, HSMS.F_I4);
            c1.add_para(HSMS.F_I4, 1, p);
            Marshal.FreeCoTaskMem(p);

            PrilavelCCode c2 = new PrilavelCCode(txtCcode_2.Text);
            c2.add_para(txtPpara_2_1.Text);
            c2.add_para(txtPpara_2_2.Text);
            p = DshLib.StringToFormatData(txtPpara_2_3.Text, HSMS.F_U4);
            c2.add_para(HSMS.F_U4, 1, p);
            Marshal.FreeCoTaskMem(p);

            fpp_class.ccode_list = new PrilavelCCode[] { c1, c2 };
            fpp_class.ccode_count = 2;
            return 0;
        }

        //-------------------------------------------  get information from server
        private void btnGetInfo_Click(object sender, EventArgs e)
        {
            if (cbId.SelectedIndex < 0) return;
            int ei = fpp_class.get(id_list[cbId.SelectedIndex]);    // ID
            OutLog("  fpp_class.get() ei=" + ei.ToString());
            if (ei >= 0) disp_fpp_class();
        }

        //------------------------------------------  delete ID
        private void btnDelIno_Click(object sender, EventArgs e)
        {
            if (cbId.SelectedIndex < 0) return;
            int ei = fpp_class.delete(id_list[cbId.SelectedIndex]);
            OutLog("  fpp_class.delete() ei=" + ei.ToString());
            setup_list();
        }

        private void btnSetState_Click(object sender, EventArgs e)
        {
            if (!int.TryParse(txtState.Text, out int st)) return;
            fpp_class.state = st;
        }

        private void btnGetState_Click(object sender, EventArgs e)
        {
            OutLog(" state = " + fpp_class.state.ToString());
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            setup_list();
        }

        //------------------------------------------------------ Send S7F23
        private string get_id()             // get selected id
        {
            if (id_count == 0)
            {
                OutLog("  !! no PPID");
                return "";
            }
            return cbId.Text;               // selected ID
        }

        private void btnS7F23_Click(object sender, EventArgs e)
        {
            string id = get_id();
            if (id == "") return;

            // The S7F23 message is built from fpp_class, so the get must come first.
            if (fpp_class.get(id) < 0)      // get class info from server
            {
                OutLog("  ?? " + id + " not found");
                return;
            }
            PrilavelS7F23Send s7f23_class = new PrilavelS7F23Send(ref fpp_class);
            int ei;
            if (cbBlock.SelectedIndex == 0) // unblock mode
            {
                ei = s7f23_class.Send(ref ackc7, cback_s7f23, 723);
                OutLog("  s7f23_class.send() ei = " + ei.ToString());
            }
            else
            {
                ei = s7f23_class.send_wait(ref ackc7);
                OutLog("  S7F23 send_wait(block mode) ei=" + ei.ToString());
            }
            s7f23_class.Dispose();
        }

        //-------------------------------------------------------- s7f23 call back function
        private static int callback_S7F23(int eqid, int end_status, ref int ackc7, uint upara)
        {
            formMain.fm.OutLog("  ! send s7f23 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {
                formMain.fm.OutLog("     ackc7 = " + ackc7.ToString() + "\n");
            }
            return 0;
        }

        //------------------------------------------------------  send S7F25
        private void btnS7F25_Click(object sender, EventArgs e)
        {
            string id = get_id();
            if (id == "") return;
            if (fpp_class.get(id) < 0)      // get class info from server
            {
                OutLog("  ?? " + id + " not found");
                return;
            }
            PrilavelS7F25Send s7f25_class = new PrilavelS7F25Send(id);

            fpp_rsp = new PrilavelFPP();    // create reply class
            int ei;
            if (cbBlock.SelectedIndex == 0) // unblock mode
            {
                ei = s7f25_class.Send(ref fpp_rsp, cback_s7f25, 725);
                OutLog("  s7f25_class.send() ei = " + ei.ToString());
            }
            else
            {
                ei = s7f25_class.send_wait(ref fpp_rsp);    // synchno mode
                OutLog("  S7F25 send_wait(block mode) ei=" + ei.ToString());
                if (ei == 0)
                {
                    disp_fpp_info.disp_DshFPP(ref fpp_rsp);
                    OutLog("");
                }
                fpp_rsp.Dispose();
            }
            s7f25_class.Dispose();
        }

        //-------------------------------------------------------- s7f25 call back function
        private static int callback_S7F25(int eqid, int end_status, ref PrilavelFPP info, uint upara)
        {
            formMain.fm.OutLog("  ! s7f25_send callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {
                disp_fpp_info.disp_DshFPP(ref info);
            }
            info.Dispose();                 // must dispose reply class
            return 0;
        }
    }
}
