using System;
using System.Windows.Forms;
using ObdeLia;

namespace PrinoRix
{
    public partial class formRCP : Form
    {
        public int eqid;                //枠ID

        private formMain fm;            //親フォーム

        private const int MAX_ID = 256;
        private int id_count;
        private string[] id_list;
        private string[] name_list;
        private DshRecipe rcp_class;

        public formRCP()
        {
            id_list = new string[MAX_ID];
            name_list = new string[MAX_ID];

            InitializeComponent();
        }

        private void formRCP_Load(object sender, EventArgs e)
        {
            this.Top = 0;
            fm = formMain.fm;
            this.Left = fm.Left + fm.Width;

            rcp_class = new DshRecipe(eqid, " ");
            setup_list();
        }

        private void formRCP_FormClosing(object sender, FormClosingEventArgs e)
        {
            formid.fRCP[eqid] = null;
            fm.btnRcp.Enabled = true;
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void setup_list()
        {
            id_count = rcp_class.get_id_list(id_list, name_list, MAX_ID);

            cbId.Items.Clear();
            cbId.Text = "----";

            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(id_list[i]);
                }
                cbId.SelectedIndex = 0;
            }
        }

        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        private void disp_rcp_class()
        {
            disp_rcp_info.disp_DshRecipe(ref rcp_class);
            OutLog("");
        }

        private void btnAlloc_Click(object sender, EventArgs e)
        {
            string dlg_id_str = "";

            int ret = dlg_id.DlgBox("Allocate RCPID ", "AllocateするRCPIDを入力してください。", "RCPID001", ref dlg_id_str);
            if (ret == 0)
            {
                int ei = rcp_class.alloc_id(dlg_id_str);
                OutLog(" rcp_class.alloc_id() ei = " + ei.ToString());

                setup_list();
                //リスト内にセット
                for (int i = 0; i < id_count; i++)
                {
                    if (id_list[i] == dlg_id_str)
                    {
                        cbId.SelectedIndex = i;
                        return;
                    }
                }
            }
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            id_count = rcp_class.get_id_list(id_list, name_list, MAX_ID);

            for (int i = 0; i < id_count; i++)
            {
                OutLog(" " + DshLib.LeftPad(i.ToString(), 3) + ". = " + id_list[i] + "\n");
            }
            setup_list();
        }

        private void btnSetInfo_Click(object sender, EventArgs e)
        {
            if (cbId.SelectedIndex < 0) return;
            rcp_class.set_id(id_list[cbId.SelectedIndex]);
            int ret = set_rcpinfo();
            if (ret != 0)
            {
                return;
            }
            int ei = rcp_class.set();
            OutLog(" rcp_class.set() ei=" + ei.ToString());

            disp_rcp_class();
        }

        private void btnGetInfo_Click(object sender, EventArgs e)
        {
            if (cbId.SelectedIndex < 0) return;
            int ei = rcp_class.get(id_list[cbId.SelectedIndex]);
            OutLog(" rcp_class.get() ei=" + ei.ToString());
            if (ei >= 0)
            {
                disp_rcp_class();
            }
        }

        private void btnDelIno_Click(object sender, EventArgs e)
        {
            if (cbId.SelectedIndex < 0) return;
            int ei = rcp_class.delete(id_list[cbId.SelectedIndex]);
            OutLog(" rcp_class.delete() ei=" + ei.ToString());

            setup_list();
        }

        private void btnSetState_Click(object sender, EventArgs e)
        {
            // The state value is the item position in cbState: SETUP=0, READY=1, SELECTING=2, STOP=3.
            rcp_class.state = Convert.ToInt32(cbState.SelectedIndex);
        }

        private void btnGetState_Click(object sender, EventArgs e)
        {
            int state = rcp_class.state;

            OutLog(" rcpid = " + cbId.Text + " state = " + state.ToString());
        }

        #region S15Fx
        private RecipeResponse errinfo3;

        private static PrilavelCallback.callback_s15f3 cback_s15f3 = new PrilavelCallback.callback_s15f3(callback_S15F3);

        private void btnS15F3_Click(object sender, EventArgs e)
        {
            PrilavelS15F3Send send_info = new PrilavelS15F3Send(eqid);

            // rmnscmd is the cbS15F3 position: Create=0, Delete=1.
            int rmnscmd = cbS15F3.SelectedIndex;
            errinfo3 = new RecipeResponse(0);
            int ei = send_info.send_S15F3(cbId.Text, rmnscmd, ref errinfo3, cback_s15f3, 1503);

            OutLog(" send_info.send_s15f3() ei = " + ei.ToString());
            OutLog(" rcpid = " + send_info.rcpid);
        }

        private static int callback_S15F3(int eqid, int end_status, ref RecipeResponse errinfo, uint upara)
        {
            DshLog.log(" ! send_info send_S15F3 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {
                disp_rcp_info.disp_DshS15Rsp(4, ref errinfo);
            }
            errinfo.Dispose();

            return 0;
        }

        private RecipeResponse errinfo5;

        private static PrilavelCallback.callback_s15f5 cback_s15f5 = new PrilavelCallback.callback_s15f5(callback_S15F5);

        private void btnS15F5_Click(object sender, EventArgs e)
        {
            PrilavelS15F5Send send_info = new PrilavelS15F5Send(eqid);
            string cur_rcpid = cbId.Text;
            string new_rcpid = txtNewRcp.Text.Trim();

            errinfo5 = new RecipeResponse(0);
            int ei = send_info.send_S15F5(cur_rcpid, new_rcpid, ref errinfo5, cback_s15f5, 1505);

            OutLog(" send_info.send_S15F5 ei = " + ei.ToString());
            OutLog(" rcpid = " + send_info.rcpid);
        }

        private static int callback_S15F5(int eqid, int end_status, ref RecipeResponse errinfo, uint upara)
        {
            DshLog.log(" ! send_info send_S15F5 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {
                disp_rcp_info.disp_DshS15Rsp(6, ref errinfo);
            }
            errinfo.Dispose();

            return 0;
        }

        private RecipeResponse errinfo7;

        private static PrilavelCallback.callback_s15f7 cback_s15f7 = new PrilavelCallback.callback_s15f7(callback_S15F7);

        private void btnS15F7_Click(object sender, EventArgs e)
        {
            PrilavelS15F7Send send_info = new PrilavelS15F7Send(eqid);
            string cur_rcpid = cbId.Text;

            errinfo7 = new RecipeResponse(0);
            int ei = send_info.send_S15F7(cur_rcpid, ref errinfo7, cback_s15f7, 1507);

            OutLog(" send_info.send_S15F7() ei = " + ei.ToString());
            OutLog(" rcpid = " + cur_rcpid);
        }

        private static int callback_S15F7(int eqid, int end_status, ref RecipeResponse errinfo, uint upara)
        {
            DshLog.log(" ! send_info.send_S15F7 Callback() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {
                disp_rcp_info.disp_DshS15Rsp(8, ref errinfo);
                DshLog.log(" rmspace = " + errinfo.rmspace.ToString());
            }
            errinfo.Dispose();

            return 0;
        }

        private RecipeResponse errinfo9;

        private static PrilavelCallback.callback_s15f9 cback_s15f9 = new PrilavelCallback.callback_s15f9(callback_S15F9);

        private void btnS15F9_Click(object sender, EventArgs e)
        {
            PrilavelS15F9Send send_info = new PrilavelS15F9Send(eqid);
            string cur_rcpid = cbId.Text;

            errinfo9 = new RecipeResponse(0);
            int ei = send_info.send_S15F9(cur_rcpid, ref errinfo9, cback_s15f9, 1509);

            OutLog(" send_info.send_S15F9() ei = " + ei.ToString());
            OutLog(" rcpid = " + cur_rcpid);
        }

        private static int callback_S15F9(int eqid, int end_status, ref RecipeResponse errinfo, uint upara)
        {
            DshLog.log(" ! send_info.send_S15F9 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log(" upara = " + upara.ToString() + "\n");
            if (end_status == 0)
            {
                disp_rcp_info.disp_DshS15Rsp(10, ref errinfo);
                DshLog.log(" rmspace = " + errinfo.rmspace.ToString());
            }
            errinfo.Dispose();

            return 0;
        }

        private RecipeResponse errinfo13;

        private static PrilavelCallback.callback_s15f13 cback_s15f13 = new PrilavelCallback.callback_s15f13(callback_S15F13);

        private void btnS15F13_Click(object sender, EventArgs e)
        {
            // A local recipe fetched fresh from the combo text; the rcp_class field stays unchanged.
            DshRecipe rcp_class = new DshRecipe(eqid, cbId.Text);
            int ei = rcp_class.get();
            if (ei < 0)
            {
                OutLog(" !! rcp " + cbId.Text + " information not got");
                return;
            }

            // Disabled until the callback re-enables it, or the send fails below.
            btnS15F13.Enabled = false;

            PrilavelS15F13Send send_info = new PrilavelS15F13Send(eqid, 0, ref rcp_class);
            errinfo13 = new RecipeResponse(0);
            ei = send_info.send_s15f13(ref errinfo13, cback_s15f13, 1513);

            OutLog(" send_info.send_s15f13() ei = " + ei.ToString());

            if (ei < 0)
            {
                btnS15F13.Enabled = true;
                OutLog(" ! ﾚｼﾋﾟ情報が得られませんでした。");
            }
        }

        private static int callback_S15F13(int eqid, int end_status, ref RecipeResponse errinfo, uint upara)
        {
            DshLog.log(" ! send_info send_S15F13 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log(" upara = " + upara.ToString() + "\n");
            if (end_status == 0)
            {
                disp_rcp_info.disp_DshS15Rsp(14, ref errinfo);
            }
            // The form's slot is null once the form was closed.
            formRCP f = formid.fRCP[eqid];
            if (f != null) f.btnS15F13.Enabled = true;
            errinfo.Dispose();

            return 0;
        }

        private RecipeSectionResponse errinfo17;

        private static PrilavelCallback.callback_s15f17 cback_s15f17 = new PrilavelCallback.callback_s15f17(callback_S15F17);

        private void btnS15F17_Click(object sender, EventArgs e)
        {
            PrilavelS15F17Send send_info = new PrilavelS15F17Send(eqid);
            string cur_rcpid = cbId.Text;
            // Text that is not a base-10 integer, for example "" or "1a", sends nothing.
            int rcpseccode;
            if (!int.TryParse(txtSecCode.Text, out rcpseccode))
            {
                OutLog(" !! rcpseccode = " + txtSecCode.Text);
                return;
            }

            errinfo17 = new RecipeSectionResponse();

            int ei = send_info.send_S15F17(cur_rcpid, rcpseccode, ref errinfo17, cback_s15f17, 1517);
            OutLog(" send_info.send_S15F17() ei = " + ei.ToString());
            OutLog(" rcpid = " + cur_rcpid);
        }

        private static int callback_S15F17(int eqid, int end_status, ref RecipeSectionResponse errinfo, uint upara)
        {
            DshLog.log(" ! send_info.send_S15F17() end_status = " + end_status.ToString() + "\n");
            if (end_status == 0)
            {
                disp_rcp_info.disp_DshRcpS15F18Rsp(ref errinfo);
            }
            errinfo.Dispose();
            return 0;
        }
        #endregion

        private int set_rcpinfo()
        {
            rcp_class.rcpbody = txtRcpBody.Text;
            rcp_class.add_attr(txtParaN1.Text, txtParaV1.Text);
            rcp_class.add_attr(txtParaN2.Text, txtParaV2.Text);

            return 0;
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            setup_list();
        }
    }
}
