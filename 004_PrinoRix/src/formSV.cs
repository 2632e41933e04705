using System;
using System.Security.Permissions;
using System.Windows.Forms;
using ObdeLia;

namespace PrinoRix
{
    /// <summary>
    /// Status variables (SV) of one equipment, the SV counterpart of formDV.
    /// </summary>
    public partial class formSV : Form
    {
        private const int MAX_ID = 4096;
        public const uint UNDEFID = 0xFFFFFFFF;

        private uint[] id_list = new uint[MAX_ID];
        private string[] name_list = new string[MAX_ID];

        public int eqid;
        private formMain fm;
        private formDgv f_dgv = null;

        private int id_count;
        private DshSV sv_class;

        public formSV()
        {
            InitializeComponent();
        }

        private void formSV_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;
            this.Top = 0;
            this.Left = fm.Left + fm.Width;

            sv_class = new DshSV(eqid);
            id_count = sv_class.get_id_list(id_list, name_list, MAX_ID);
            cbId.Items.Clear();
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(name_list[i]);
                }
                cbId.SelectedIndex = 0;
            }
            refresh_val();
        }

        private void formSV_FormClosing(object sender, FormClosingEventArgs e)
        {
            formid.fSV[eqid] = null;
            fm.btnSv.Enabled = true;
            post_closing();
            class_form_info.reset_form_info(eqid, 1);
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
            if (cbId.SelectedIndex < 0)
            {
                OutLog("!! svid invalid");
                return UNDEFID;
            }
            uint id = id_list[cbId.SelectedIndex];
            sv_class.set_id(id);
            if (!sv_class.valid)
            {
                OutLog("!! svid invalid");
                return UNDEFID;
            }
            OutLog("** svid = " + id + " " + name_list[cbId.SelectedIndex]);
            return id;
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            OutLog("----- SVID List -----");
            uint svid = get_id();

            int count = sv_class.get_id_list(id_list, name_list, MAX_ID);
            for (int i = 0; i < count; i++)
            {
                OutLog("   " + DshLib.LeftPad(i.ToString(), 3) + ". = " +
                    DshLib.LeftPad(id_list[i].ToString(), 5) + " " + name_list[i] + "\n");
            }
        }

        private void btnGetAll_Click(object sender, EventArgs e)
        {
            uint svid = get_id();
            disp_v_info.disp_DshSV(ref sv_class);
        }

        private void btnGetName_Click(object sender, EventArgs e)
        {
            if (get_id() == UNDEFID) return;
            OutLog("    vname = " + sv_class.name);
        }

        private void btnSetVal_Click(object sender, EventArgs e)
        {
            if (get_id() == UNDEFID) return;
            IntPtr pv = DshLib.StringToFormatData(txtVal.Text, sv_class.format);
            int ret = sv_class.set_value(pv);
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(pv);
            if (ret < 0) OutLog("  !! set error");
            else OutLog("  set OK");
        }

        private void btnGetVal_Click(object sender, EventArgs e)
        {
            if (get_id() == UNDEFID) return;
            OutLog("    value   = " + DshLib.ptr_to_string(sv_class.value, sv_class.format));
            if (sv_class.list_vcount > 0)
            {
                OutLog("      - LIST items - v count = " + sv_class.list_vcount.ToString());
                disp_v_info.disp_linked_var(eqid, sv_class.list_vcount, sv_class.list_vid_list, 0);
            }
        }

        private void btnGetNominal_Click(object sender, EventArgs e)
        {
            if (get_id() == UNDEFID) return;
            OutLog("    nominal = " + DshLib.DshPtrToFmtDataString(sv_class.nominal, sv_class.format, sv_class.size));
        }

        private void btnGetMin_Click(object sender, EventArgs e)
        {
            if (get_id() == UNDEFID) return;
            OutLog("    min     = " + DshLib.DshPtrToFmtDataString(sv_class.min_value, sv_class.format, sv_class.size));
        }

        private void btnGetMax_Click(object sender, EventArgs e)
        {
            if (get_id() == UNDEFID) return;
            OutLog("    max     = " + DshLib.DshPtrToFmtDataString(sv_class.max_value, sv_class.format, sv_class.size));
        }

        private void btnGetFormat_Click(object sender, EventArgs e)
        {
            if (get_id() == UNDEFID) return;
            OutLog("    vname = " + sv_class.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(sv_class.format));
        }

        private void btnGetArraySize_Click(object sender, EventArgs e)
        {
            if (get_id() == UNDEFID) return;
            OutLog("    size    = " + sv_class.size.ToString());
        }

        private void btnGetUnits_Click(object sender, EventArgs e)
        {
            if (get_id() == UNDEFID) return;
            OutLog("    units = " + sv_class.units);
        }

        private void cbId_SelectedIndexChanged(object sender, EventArgs e)
        {
            refresh_val();
        }

        private void refresh_val()
        {
            if (get_id() == UNDEFID) return;
            txtVal.Text = DshLib.ptr_to_string(sv_class.value, sv_class.format);
        }

        [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            // formDgv closing
            if (m.Msg == 3009)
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
            f_dgv.set_XDGV(formDgv.XDGV_SV);
            btnShowDgv.Enabled = false;
            f_dgv.Show();
        }

        private void post_closing()
        {
            if (f_dgv != null) f_dgv.close_flag = 1;
        }
    }
}
