using System;
using System.Drawing;
using System.Windows.Forms;
using ObdeLia;

namespace PrinoRix
{
    public partial class formCAR : Form
    {
        public int eqid;

        private formMain fm;
        private int id_count;
        private const int MAX_ID = 256;
        private string[] id_list = new string[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        private DshCar obj_info;

        private const int MAX_SLOT = 25;
        private int[] car_slot_id = new int[MAX_SLOT];
        private TextBox[] slot_text_blk = new TextBox[MAX_SLOT];

        public formCAR()
        {
            InitializeComponent();
        }

        private void formCAR_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;

            this.Top = 0;
            this.Left = fm.Left + fm.Width;

            obj_info = new DshCar(eqid, " ");

            init_slot_text();
            setup_list();
            setup_slotid();

            refresh_val();
        }

        private void formCAR_FormClosing(object sender, FormClosingEventArgs e)
        {
            formid.fCAR[eqid] = null;
            fm.btnCar.Enabled = true;
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void setup_list()
        {
            id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);
            cbId.Items.Clear();
            cbId.Text = "----";

            if (id_count > 0)
            {
                for (int ii = 0; ii < id_count; ii++)
                {
                    cbId.Items.Add(id_list[ii]);
                }
                cbId.SelectedIndex = 0;
            }
        }

        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public void disp_obj_info()
        {
            disp_car_info.disp_DshCar(ref obj_info);
            OutLog("");
        }

        private void btnAlloc_Click(object sender, EventArgs e)
        {
            string new_carid = "";
            int ei = dlg_id.DlgBox("Allocate CARID ", "AllocateするCARIDを入力してください。", "CARID001", ref new_carid);
            if (ei == 0)
            {
                ei = obj_info.alloc_id(new_carid);
                OutLog(" obj_info.alloc_id() ei = " + ei.ToString());
                setup_list();
                for (int ii = 0; ii < id_count; ii++)
                {
                    if (id_list[ii] == new_carid)
                    {
                        cbId.SelectedIndex = ii;
                        break;
                    }
                }
            }
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);
            OutLog(" GetList() id_count = " + id_count.ToString());
            for (int ii = 0; ii < id_count; ii++)
            {
                OutLog(" " + DshLib.LeftPad(ii.ToString(), 3) + ". = " + id_list[ii] + "\n");
            }
            setup_list();
        }

        private void btnSetInfo_Click(object sender, EventArgs e)
        {
            obj_info = new DshCar(eqid, cbId.Text);

            int ei = setup_car_info();
            if (ei != 0) return;

            ei = obj_info.set();
            OutLog(" obj_info.set() ei=" + ei.ToString());
            disp_obj_info();
        }

        private void btnGetInfo_Click(object sender, EventArgs e)
        {
            int ei = obj_info.get(cbId.Text);
            OutLog(" obj_info.get() carid = " + cbId.Text + " ei=" + ei.ToString());
            if (ei == 0)
            {
                disp_obj_info();
            }
        }

        private void btnDelIno_Click(object sender, EventArgs e)
        {
            int ei = obj_info.delete(cbId.Text);
            OutLog(" obj_info.delete() ei=" + ei.ToString());
            setup_list();
        }

        private void btnSetIdState_Click(object sender, EventArgs e)
        {
            obj_info.id_status = Convert.ToInt32(txtIdStatus.Text);
            OutLog(" obj_info.id_status = " + obj_info.id_status.ToString());
        }

        private void btnGetState_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.id_status");
            OutLog(" IdStatus = " + obj_info.id_status.ToString());
        }

        private void btnSetMapStatus_Click(object sender, EventArgs e)
        {
            obj_info.map_status = Convert.ToInt32(txtMapStatus.Text);
            OutLog(" obj_info.map_status = " + obj_info.map_status.ToString());
        }

        private void btnGetMapStatus_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.map_status");
            OutLog(" MapStatus = " + obj_info.map_status.ToString());
        }

        private void btnSetAccStatus_Click(object sender, EventArgs e)
        {
            obj_info.acc_status = Convert.ToInt32(txtAccStatus.Text);
            OutLog(" obj_acc_status = " + obj_info.acc_status.ToString());
        }

        private void btnGetAccStatus_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.acc_status");
            OutLog(" AccessStatus = " + obj_info.acc_status.ToString());
        }

        private void btnSetLocation_Click(object sender, EventArgs e)
        {
            obj_info.location = txtLocation.Text;
            OutLog(" obj_info.location = " + obj_info.location);
        }

        private void btnGetLocation_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.locatin");
            OutLog(" location = " + obj_info.location);
        }

        private void btnSetUsage_Click(object sender, EventArgs e)
        {
            obj_info.usage = txtUsage.Text;
            OutLog(" obj_info.usage = " + obj_info.usage);
        }

        private void btnGetUsage_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.usage");
            OutLog(" usage = " + obj_info.usage);
        }

        private void btnSetSlotMap_Click(object sender, EventArgs e)
        {
            int slot_id = get_slot_id();
            if (slot_id == -1) return;

            obj_info.slot_list[slot_id].id = Convert.ToInt32(slot_text_blk[slot_id].Text);
            disp_car_info.disp_slot_info(slot_id, ref obj_info.slot_list[slot_id]);
        }

        private void btnGetSlotMap_Click(object sender, EventArgs e)
        {
            int slot_id = get_slot_id();
            if (slot_id == -1) return;

            OutLog(" obj_info.slot_list[" + slot_id.ToString() + "]");
            disp_car_info.disp_slot_info(slot_id, ref obj_info.slot_list[slot_id]);
        }

        private int setup_car_info()
        {
            int slot_count = Convert.ToInt32(txtSlotCount.Text);
            if (slot_count <= 0 || slot_count > MAX_SLOT)
            {
                slot_count = MAX_SLOT;
                txtSlotCount.Text = slot_count.ToString();
            }

            set_slot_id();

            int slot_max = MAX_SLOT;
            string usage = txtUsage.Text;
            string location = txtLocation.Text;
            int mapstatus = Convert.ToInt32(txtMapStatus.Text);
            int idstatus = Convert.ToInt32(txtIdStatus.Text);
            int accstatus = Convert.ToInt32(txtAccStatus.Text);
            obj_info.init_set(cbId.Text, slot_max, usage, mapstatus, idstatus, accstatus, location);

            for (int ii = 0; ii < slot_count; ii++)
            {
                PrilavelCarSlot obj_slot = new PrilavelCarSlot(car_slot_id[ii], txtSubstid.Text, txtMid.Text, txtLocation.Text);
                obj_info.add(obj_slot);
            }
            return 0;
        }

        private void setup_slotid()
        {
            for (int ii = 0; ii < MAX_SLOT; ii++)
            {
                slot_text_blk[ii].Text = (ii + 1).ToString();
            }
        }

        private void init_slot_text()
        {
            int max_col = 10;
            Point pos = new Point();

            for (int ii = 0; ii < MAX_SLOT; ii++)
            {
                slot_text_blk[ii] = new TextBox();
                this.Controls.Add(slot_text_blk[ii]);

                slot_text_blk[ii].Name = "txtSlot_" + (ii + 1).ToString();
                slot_text_blk[ii].Text = (ii + 1).ToString();
                slot_text_blk[ii].Width = 32;

                int cc = ii / max_col;
                int rr = ii % max_col;

                pos.X = 237 + cc * 40;
                pos.Y = 190 + rr * 24;
                slot_text_blk[ii].Location = pos;
                slot_text_blk[ii].TextAlign = HorizontalAlignment.Right;
            }
        }

        private void set_slot_id()
        {
            for (int ii = 0; ii < MAX_SLOT; ii++)
            {
                car_slot_id[ii] = Convert.ToInt32(slot_text_blk[ii].Text);
            }
        }

        private int get_slot_id()
        {
            int pos = Convert.ToInt32(txtSlotPos.Text, 10);
            if (pos < 0 || pos >= obj_info.slot_count)
            {
                OutLog(" !! slot pos error(0-24) " + "\n");
                pos = -1;
            }
            return pos;
        }

        private void cbId_SelectedIndexChanged(object sender, EventArgs e)
        {
            refresh_val();
        }

        private void refresh_val()
        {
            if (id_count == 0) return;

            int ei = obj_info.get(cbId.Text);
            if (ei < 0) return;
            disp_info(obj_info);
        }

        public void disp_info(DshCar info)
        {
            txtUsage.Text = info.usage;
            txtIdStatus.Text = info.id_status.ToString();
            txtAccStatus.Text = info.acc_status.ToString();
            txtMapStatus.Text = info.map_status.ToString();
            txtSlotCount.Text = info.slot_count.ToString();
            txtLocation.Text = info.location;

            if (info.slot_count <= 0) return;

            for (int ii = 0; ii < info.slot_count; ii++)
            {
                slot_text_blk[ii].Text = info.slot_list[ii].id.ToString();
            }
        }
    }
}
