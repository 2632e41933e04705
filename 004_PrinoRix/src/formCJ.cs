using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ObdeLia;

namespace PrinoRix
{
    public partial class formCJ : Form
    {
        public int eqid;

        private formMain fm;

        private const int MAX_ID = 256;
        private int id_count;
        private string[] id_list = new string[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        private int carid_count;
        private string[] carid_list = new string[MAX_ID];
        private string[] carname_list = new string[MAX_ID];
        private int prjid_count;
        private string[] prjid_list = new string[MAX_ID];
        private string[] prjname_list = new string[MAX_ID];
        private int ceid_count;
        private uint[] ceid_list = new uint[MAX_ID];
        private string[] cename_list = new string[MAX_ID];

        private ControlJob obj_info;

        private ControlJobResponse errinfo9 = new ControlJobResponse();
        private ControlJobResponse errinfo11 = new ControlJobResponse();
        private DshS16F27Rsp erinfo27 = new DshS16F27Rsp();

        private static PrilavelCallback.callback_s14f9 cback_s14f9 = new PrilavelCallback.callback_s14f9(callback_S14F9);
        private static PrilavelCallback.callback_s14f11 cback_s14f11 = new PrilavelCallback.callback_s14f11(callback_S14F11);
        private static PrilavelCallback.callback_s16f27 cback_s16f27 = new PrilavelCallback.callback_s16f27(callback_S16F27);

        public formCJ()
        {
            InitializeComponent();
        }

        private void formCJ_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;
            Top = 0;
            Left = fm.Left + fm.Width;

            if (fm.ck_equip())
            {
                btnS14F9.Enabled = false;
                btnS14F11.Enabled = false;
                gbS16F27.Enabled = false;
            }

            obj_info = new ControlJob(eqid);
            setup_list();

            setup_state_list();
            setup_cj_cmd_list();
        }

        private void formCJ_FormClosing(object sender, FormClosingEventArgs e)
        {
            formid.fCJ[eqid] = null;
            fm.btnCj.Enabled = true;
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        private void disp_obj_info()
        {
            disp_cj_info.disp_DshCj(eqid, ref obj_info);
            OutLog("");
        }

        private void setup_list()
        {
            id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);
            cbId.Items.Clear();
            cbId.Text = "----";
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++) cbId.Items.Add(id_list[i]);
                cbId.SelectedIndex = 0;
            }

            DshCar car_info = new DshCar(eqid);
            carid_count = car_info.get_id_list(carid_list, carname_list, MAX_ID);
            cbCaridInput.Items.Clear();
            cbCaridInput.Text = "----";
            if (carid_count > 0)
            {
                for (int i = 0; i < carid_count; i++) cbCaridInput.Items.Add(carid_list[i]);
                cbCaridInput.SelectedIndex = 0;
            }

            cbCaridStatus.Items.Clear();
            cbCaridStatus.Text = "----";
            if (carid_count > 0)
            {
                for (int i = 0; i < carid_count; i++) cbCaridStatus.Items.Add(carid_list[i]);
                cbCaridStatus.SelectedIndex = 0;
            }

            cbCaridSrc.Items.Clear();
            cbCaridSrc.Text = "----";
            if (carid_count > 0)
            {
                for (int i = 0; i < carid_count; i++) cbCaridSrc.Items.Add(carid_list[i]);
                cbCaridSrc.SelectedIndex = 0;
            }

            cbCaridDst.Items.Clear();
            cbCaridDst.Text = "----";
            if (carid_count > 0)
            {
                for (int i = 0; i < carid_count; i++) cbCaridDst.Items.Add(carid_list[i]);
                cbCaridDst.SelectedIndex = 0;
            }

            DshPrj prj = new DshPrj(eqid);
            prjid_count = prj.get_id_list(prjid_list, prjname_list, MAX_ID);
            cbPrjidCurrent.Items.Clear();
            cbPrjidCurrent.Text = "----";
            if (prjid_count > 0)
            {
                for (int i = 0; i < prjid_count; i++) cbPrjidCurrent.Items.Add(prjid_list[i]);
                cbPrjidCurrent.SelectedIndex = 0;
            }

            cbPrjidProc.Items.Clear();
            cbPrjidProc.Text = "----";
            if (prjid_count > 0)
            {
                for (int i = 0; i < prjid_count; i++) cbPrjidProc.Items.Add(prjid_list[i]);
                cbPrjidProc.SelectedIndex = 0;
            }

            cbPrjidState.Items.Clear();
            cbPrjidState.Text = "----";
            if (prjid_count > 0)
            {
                for (int i = 0; i < prjid_count; i++) cbPrjidState.Items.Add(prjid_list[i]);
                cbPrjidState.SelectedIndex = 0;
            }

            DshCE ce_info = new DshCE(eqid, 0u);
            ceid_count = ce_info.get_id_list(ceid_list, cename_list, MAX_ID);
            cbCeid.Items.Clear();
            if (ceid_count > 0)
            {
                for (int i = 0; i < ceid_count; i++) cbCeid.Items.Add(cename_list[i]);
                cbCeid.SelectedIndex = 0;
            }
        }

        private void btnAlloc_Click(object sender, EventArgs e)
        {
            string str = "";
            int ei = dlg_id.DlgBox("Allocate CJID ", "AllocateするCJIDを入力してください。", "CJID001", ref str);
            if (ei == 0)
            {
                obj_info.alloc_id(str);
                OutLog(" obj_info.alloc_id() ei = " + ei.ToString());
                setup_list();
                for (int i = 0; i < id_count; i++)
                {
                    if (id_list[i] == str)
                    {
                        cbId.SelectedIndex = i;
                        return;
                    }
                }
            }
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);
            OutLog(" GetList() id_count = " + id_count.ToString());
            for (int i = 0; i < id_count; i++)
            {
                OutLog(" " + DshLib.LeftPad(i.ToString(), 3) + ". = " + id_list[i] + "\n");
            }
            setup_list();
        }

        private void btnSetInfo_Click(object sender, EventArgs e)
        {
            int ei = setup_cj_info();
            if (ei != 0) return;

            ei = obj_info.set();
            OutLog(" obj_info.set() ei=" + ei.ToString());

            disp_obj_info();
        }

        private int setup_cj_info()
        {
            obj_info.id = cbId.Text;
            obj_info.objspec = txtObjspec.Text;
            obj_info.objtype = txtObjtype.Text;

            List<DshCjAttrInfo> list = new List<DshCjAttrInfo>();
            DshCjAttrInfo a;

            a = add_attr(list, DshCjAttr.carr_id_list, "CarrierInputSpec");
            a.text_list = new DshTextList();
            a.text_list.add(cbCaridInput.Text);

            a = add_attr(list, DshCjAttr.slot_list, "CurrentPRJob");
            a.text_list = new DshTextList();
            a.text_list.add(cbPrjidCurrent.Text);

            a = add_attr(list, DshCjAttr.process_program_id, "DataCollectionPlan");
            a.str_data = txtCollect.Text;

            a = add_attr(list, DshCjAttr.material_out_status, "MtrlOutByStatus");
            DshMaterialOutStatus mstat = new DshMaterialOutStatus();
            mstat.status = cbMtrlStatus.SelectedIndex;
            mstat.car_slot.carid = cbCaridStatus.Text;
            a.mtrl_out_status = new DshMaterialOutStatus[] { mstat };
            a.status_count = 1;

            a = add_attr(list, DshCjAttr.material_out_spec, "MtrlOutSpec");
            DshMaterialOutSpec mspec = new DshMaterialOutSpec();
            mspec.src_car_slot.carid = cbCaridSrc.Text;
            mspec.dst_car_slot.carid = cbCaridDst.Text;
            a.mtrl_out_spec = new DshMaterialOutSpec[] { mspec };
            a.spec_count = 1;

            a = add_attr(list, DshCjAttr.pause_event, "PauseEvent");
            a.pause_event = new DshPauseEvent();
            if (cbCeid.SelectedIndex >= 0)
            {
                a.pause_event.ceid_list = new uint[] { ceid_list[cbCeid.SelectedIndex] };
                a.pause_event.count = 1;
            }

            a = add_attr(list, DshCjAttr.proc_control_spec, "ProcessingCtrlSpec");
            DshProcControlSpec pspec = new DshProcControlSpec();
            pspec.prjobid = cbPrjidProc.Text;
            pspec.control_rule_list.control_list = new DshObjPara[] { new DshObjPara(txtControlName.Text, txtControlVal.Text) };
            pspec.control_rule_list.count = 1;
            DshStatusPara orule = new DshStatusPara();
            orule.status = cbOutputStatus.SelectedIndex;
            orule.format = DshLib.TDATA_ASCII;
            orule.size = txtOutputVal.Text.Length;
            orule.value = Marshal.StringToCoTaskMemAnsi(txtOutputVal.Text);
            pspec.output_rule_list.output_list = new DshStatusPara[] { orule };
            pspec.output_rule_list.count = 1;
            a.proc_control_spec = new DshProcControlSpec[] { pspec };
            a.proc_count = 1;

            a = add_attr(list, DshCjAttr.ordered_mgmt_flag, "ProcessOrderMgmt");
            a.num_data = cbOrderMgmt.SelectedIndex;

            a = add_attr(list, DshCjAttr.prj_state_list, "PRJobStatusList");
            a.prj_state_list = new DshPrjStateList();
            a.prj_state_list.prj_list = new string[] { cbPrjidState.Text };
            a.prj_state_list.state_list = new int[] { cbPrjState.SelectedIndex };
            a.prj_state_list.count = 1;

            a = add_attr(list, DshCjAttr.start_method_flag, "StartMethod");
            a.num_data = cbJobStart.SelectedIndex;

            obj_info.attr_list = list.ToArray();
            obj_info.attr_count = list.Count;
            return 0;
        }

        private static DshCjAttrInfo add_attr(List<DshCjAttrInfo> list, DshCjAttr index, string attrid)
        {
            DshCjAttrInfo a = new DshCjAttrInfo();
            a.attr_index = (int)index;
            a.attrid = attrid;
            list.Add(a);
            return a;
        }

        private void btnGetInfo_Click(object sender, EventArgs e)
        {
            if (cbId.SelectedIndex < 0) return;
            int ei = obj_info.get(id_list[cbId.SelectedIndex]);
            OutLog(" obj_info.get() ei=" + ei.ToString());

            if (ei < 0) return;

            disp_obj_info();
        }

        private void btnDelIno_Click(object sender, EventArgs e)
        {
            if (cbId.SelectedIndex < 0) return;
            int ei = obj_info.delete(id_list[cbId.SelectedIndex]);
            OutLog(" obj_info.delete() ei=" + ei.ToString());

            setup_list();
        }

        private void btnSetState_Click(object sender, EventArgs e)
        {
            obj_info.state = Convert.ToInt32(cbState.SelectedIndex);
        }

        private void btnGetState_Click(object sender, EventArgs e)
        {
            int state = obj_info.state;
            OutLog(" prjid = " + cbId.Text + " state = " + state.ToString());
        }

        private void setup_state_list()
        {
            cbState.Items.Clear();
            cbState.Items.Add("Queued");
            cbState.Items.Add("Selected");
            cbState.Items.Add("WaitingForHost");
            cbState.Items.Add("Executing");
            cbState.Items.Add("Paused");
            cbState.Items.Add("Completed");
            cbState.SelectedIndex = 0;

            cbMtrlStatus.Items.Clear();
            for (int i = 0; i <= 9; i++) cbMtrlStatus.Items.Add(i.ToString());
            cbMtrlStatus.SelectedIndex = 0;

            cbOutputStatus.Items.Clear();
            for (int i = 0; i <= 9; i++) cbOutputStatus.Items.Add(i.ToString());
            cbOutputStatus.SelectedIndex = 0;

            cbPrjState.Items.Clear();
            for (int i = 0; i <= 9; i++) cbPrjState.Items.Add(i.ToString());
            cbPrjState.SelectedIndex = 0;

            cbOrderMgmt.Items.Clear();
            cbOrderMgmt.Items.Add("---");
            cbOrderMgmt.Items.Add("ARRIVAL");
            cbOrderMgmt.Items.Add("OPTOIMIZE");
            cbOrderMgmt.Items.Add("LIST");
            cbOrderMgmt.SelectedIndex = 1;

            cbJobStart.Items.Clear();
            cbJobStart.Items.Add("FALSE");
            cbJobStart.Items.Add("TRUE");
            cbJobStart.SelectedIndex = 0;
        }

        private void setup_cj_cmd_list()
        {
            cbCjCmd.Items.Clear();
            cbCjCmd.Items.Add("CjStart");
            cbCjCmd.Items.Add("CjPause");
            cbCjCmd.Items.Add("CjResume");
            cbCjCmd.Items.Add("CjCancel");
            cbCjCmd.Items.Add("CjDeselect");
            cbCjCmd.Items.Add("CjStop");
            cbCjCmd.Items.Add("CjAbort");
            cbCjCmd.Items.Add("CJHOQ");
            cbCjCmd.SelectedIndex = 0;

            cbCount.Items.Clear();
            cbCount.Items.Add("0");
            cbCount.Items.Add("1");
            cbCount.SelectedIndex = 0;

            txtParaname.Text = "S14F27Para";
            txtParaval.Text = "123456";
        }

        private void btnS14F9_Click(object sender, EventArgs e)
        {
            string cjid = cbId.Text;

            ControlJob cj = new ControlJob(eqid);
            if (cj.get(cjid) < 0)
            {
                OutLog(" ?? id not found");
            }
            else
            {
                btnS14F9.Enabled = false;

                PrilavelS14F9Send send_info = new PrilavelS14F9Send(eqid, ref cj);
                errinfo9 = new ControlJobResponse();
                int ei = send_info.send_S14F9(ref errinfo9, cback_s14f9, 1409u);
                OutLog(" send_info.send_S14F9() ei = " + ei.ToString());
                if (ei < 0)
                {
                    btnS14F9.Enabled = true;
                    OutLog(" ! CJ情報が送信できませんでした。");
                }
                else
                {
                    OutLog(" cjid = " + cj.cjid);
                }
            }
        }

        private static int callback_S14F9(int eqid, int end_status, ref ControlJobResponse errinfo, uint upara)
        {
            DshLog.log(" ! send_info send_S14F9 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log(" upara = " + upara.ToString() + "\n");
            if (end_status == 0)
            {
                disp_cj_info.disp_DshS14Rsp(10, ref errinfo);
            }

            formCJ f = formid.fCJ[eqid];
            if (f != null && f.IsHandleCreated) f.BeginInvoke(new MethodInvoker(() => f.btnS14F9.Enabled = true));

            errinfo.Dispose();
            return 0;
        }

        private void btnS14F11_Click(object sender, EventArgs e)
        {
            string cjid = cbId.Text;

            ControlJob cj = new ControlJob(eqid, cjid);
            if (cj.get(cjid) < 0)
            {
                OutLog(" ?? id not found");
                return;
            }

            PrilavelS14F11Send send_info = new PrilavelS14F11Send(eqid, ref cj);
            errinfo11 = new ControlJobResponse();
            int ei = send_info.send_s14f11(ref errinfo11, cback_s14f11, 14011u);
            OutLog(" send_info.send_s14f11() ei = " + ei.ToString());
            if (ei < 0)
            {
                OutLog(" ! CJ情報が得られませんでした。");
                return;
            }

            OutLog(" cjid = " + cj.cjid);
        }

        private static int callback_S14F11(int eqid, int end_status, ref ControlJobResponse errinfo, uint upara)
        {
            DshLog.log(" ! send_info send_S14F11 Callback() end_status = " + end_status.ToString() + "\n");
            DshLog.log(" upara = " + upara.ToString() + "\n");
            if (end_status == 0)
            {
                disp_cj_info.disp_DshS14Rsp(12, ref errinfo);
            }

            errinfo.Dispose();
            return 0;
        }

        private void btnS16F27_Click(object sender, EventArgs e)
        {
            if (id_count == 0) return;

            PrilavelS16F27Send send_info = new PrilavelS16F27Send(eqid);
            PrilavelCjCmd cmd_info = new PrilavelCjCmd();
            string pcid = cbId.Text;
            int pcmd = cbCjCmd.SelectedIndex;
            if (cbCount.SelectedIndex == 0)
            {
                cmd_info.set_cmd_info(pcid, pcmd);
            }
            else if (cbCount.SelectedIndex > 0)
            {
                cmd_info.set_cmd_info(pcid, pcmd, txtParaname.Text, txtParaval.Text);
            }

            send_info.set_cmd_info(cmd_info);

            erinfo27 = new DshS16F27Rsp();
            int ei = send_info.send_S16F27(ref erinfo27, cback_s16f27, 16027u);
            OutLog("  send_info.send_S16F27() ei = " + ei.ToString());

            send_info.Dispose();
            cmd_info.Dispose();
        }

        private static int callback_S16F27(int eqid, int end_status, ref DshS16F27Rsp errinfo, uint upara)
        {
            DshLog.log(" ! send_info send_S16F27 Callback() end_status = " + end_status.ToString() + "\n");

            if (end_status == 0)
            {
                disp_cj_info.disp_DshS16F27Rsp(ref errinfo);
            }
            errinfo.Dispose();
            return 0;
        }
    }
}
