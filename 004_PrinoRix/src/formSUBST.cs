using System;
using System.Windows.Forms;
using ObdeLia;

namespace PrinoRix
{
    public partial class formSUBST : Form
    {
        public int eqid;
        private formMain fm;

        private int id_count;
        private const int MAX_ID = 256;
        private string[] id_list = new string[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        private DshSubst obj_info;

        public formSUBST()
        {
            InitializeComponent();

            btnAddLocHist.Click += new EventHandler(btnAddLocHist_Click);
        }

        private void formSUBST_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;
            this.Top = 0;
            this.Left = fm.Left + fm.Width;

            obj_info = new DshSubst(eqid, " ");

            //サブストリレートID
            setup_list();

            //stateリスト
            setup_state_list();

            //LocHistに時刻を設定
            txtHLocId_DoubleClick(sender, e);
            txtTimeIn_DoubleClick(sender, e);
            txtTimeOut_DoubleClick(sender, e);
        }

        private void formSUBST_FormClosing(object sender, FormClosingEventArgs e)
        {
            //フォームのインスタンスをクリア
            formid.fSUBST[eqid] = null;

            fm.btnSubst.Enabled = true;
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void setup_list()
        {
            //Substパラメータ・リストの取得
            id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);

            //サブストリレートID設定用リスト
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

        //画面へのログ出力
        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        private void disp_obj_info()
        {
            //登録データ内容の表示
            disp_substrate_info.disp_DshSubst(ref obj_info);
            OutLog("");
        }

        //新規基板情報のAllocate処理イベント
        private void btnAlloc_Click(object sender, EventArgs e)
        {
            string newId = "";
            int ei = dlg_id.DlgBox("Allocate SUBSTID ", "AllocateするSUBSTIDを入力してください。", "SUBSTID001", ref newId);
            if (ei == 0)
            {
                //データ・アイテムを新規登録(Allocate)
                ei = obj_info.alloc_id(newId);
                OutLog(" obj_info.alloc_id() ei = " + ei.ToString());

                setup_list();

                for (int i = 0; i < id_count; i++)
                {
                    if (id_list[i] == newId)
                    {
                        cbId.SelectedIndex = i;
                        break;
                    }
                }
            }
        }

        //サブストリレートID一覧の取得イベント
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

        //ユーザーが入力した情報を登録するイベント
        private void btnSetInfo_Click(object sender, EventArgs e)
        {
            //選択中のサブストリレートID用のオブジェクトを生成
            obj_info = new DshSubst(eqid, cbId.Text);

            setup_subst_info();

            //データ・アイテムの登録(新規にAllocateされている場合は更新)
            int ei = obj_info.set();
            OutLog(" obj_info.set() ei=" + ei.ToString());

            //バリューの内容表示
            disp_obj_info();
        }

        //サブストリレートID別の情報取得イベント
        private void btnGetInfo_Click(object sender, EventArgs e)
        {
            //データ・アイテムの取得
            int ei = obj_info.get(cbId.Text);
            OutLog(" obj_info.get() ei=" + ei.ToString());

            if (ei == 0)
            {
                disp_obj_info();
            }
        }

        //サブストリレートID別の情報を削除する為のイベント
        private void btnDelIno_Click(object sender, EventArgs e)
        {
            //データ・アイテムの削除
            int ei = obj_info.delete(cbId.Text);
            OutLog(" obj_info.delete() ei=" + ei.ToString());

            setup_list();
        }

        //各アイテムの設定イベント
        private void btnSetAcqID_Click(object sender, EventArgs e)
        {
            obj_info.acquired_id = txtAcqID.Text;
            OutLog(" obj_info.acquired_id(set) = " + obj_info.acquired_id);
        }

        private void btnGetAcqID_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.acquired_id(get) = " + obj_info.acquired_id);
        }

        private void btnSetLotId_Click(object sender, EventArgs e)
        {
            obj_info.lot_id = txtLotId.Text;
            OutLog(" obj_info.lot_id(set) = " + obj_info.lot_id);
        }

        private void btnGetLotId_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.lot_id(get) = " + obj_info.lot_id);
        }

        private void btnSetLocId_Click(object sender, EventArgs e)
        {
            obj_info.location = cbSubstLoc.Text;
            OutLog(" obj_info.location(set) = " + obj_info.location);
        }

        private void btnGetLocId_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.location(get) = " + obj_info.location);
        }

        private void btnSetSource_Click(object sender, EventArgs e)
        {
            obj_info.source = cbSource.Text;
            OutLog(" obj_info.source(set) = " + obj_info.source);
        }

        private void btnGetSource_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.source(get) = " + obj_info.source);
        }

        private void btnSetDest_Click(object sender, EventArgs e)
        {
            obj_info.destination = cbDest.Text;
            OutLog(" obj_info.destination(set) = " + obj_info.destination);
        }

        private void btnGetDest_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.destination(get) = " + obj_info.destination);
        }

        private void btnSetBatchLoc_Click(object sender, EventArgs e)
        {
            obj_info.batch_location = txtBatchLocID.Text;
            OutLog(" obj_info.batch_location(set) = " + obj_info.batch_location);
        }

        private void btnGetBatchLoc_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.batch_location(get) = " + obj_info.batch_location);
        }

        private void btnSetPosInBat_Click(object sender, EventArgs e)
        {
            obj_info.pos_in_batch = txtPosInBatch.Text;
            OutLog(" obj_info.pos_in_batch(set) = " + obj_info.pos_in_batch);
        }

        private void btnGetPosInBat_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.pos_in_batch(get) = " + obj_info.pos_in_batch);
        }

        private void btnSetState_Click(object sender, EventArgs e)
        {
            obj_info.state = cbStatus.SelectedIndex;
            OutLog(" obj_info.state(set) = " + obj_info.state.ToString());
        }

        private void btnGetState_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.state(get) = " + obj_info.state.ToString());
        }

        private void btnSetIdStatus_Click(object sender, EventArgs e)
        {
            obj_info.id_status = cbIdStatus.SelectedIndex;
            OutLog(" obj_info.id_status(set) = " + obj_info.id_status.ToString());
        }

        private void btnGetIdStatus_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.id_status(get) = " + obj_info.id_status.ToString());
        }

        private void btnSetMateStat_Click(object sender, EventArgs e)
        {
            obj_info.material_status = cbMaterialStatus.SelectedIndex;
            OutLog(" obj_info.material_status(set) = " + obj_info.material_status.ToString());
        }

        private void btnGetMateStat_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.material_status(get) = " + obj_info.material_status.ToString());
        }

        private void btnSetProcState_Click(object sender, EventArgs e)
        {
            obj_info.proc_state = cbProcState.SelectedIndex;
            OutLog(" obj_info.proc_state(set) = " + obj_info.proc_state.ToString());
        }

        private void btnGetProcState_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.proc_state(get) = " + obj_info.proc_state.ToString());
        }

        private void btnSetLocStat_Click(object sender, EventArgs e)
        {
            obj_info.loc_state = cbLocState.SelectedIndex;
            OutLog(" obj_info.loc_state(set) = " + obj_info.loc_state.ToString());
        }

        private void btnGetLocStat_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.loc_state(get) = " + obj_info.loc_state.ToString());
        }

        private void btnSetType_Click(object sender, EventArgs e)
        {
            obj_info.type = cbType.SelectedIndex;
            OutLog(" obj_info.type(set) = " + obj_info.type.ToString());
        }

        private void btnGetType_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.type(get) = " + obj_info.type.ToString());
        }

        private void btnSetUsage_Click(object sender, EventArgs e)
        {
            obj_info.usage = cbUsage.SelectedIndex;
            OutLog(" obj_info.usage(set) = " + obj_info.usage.ToString());
        }

        private void btnGetUsage_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.usage(get) = " + obj_info.usage.ToString());
        }

        private void btnResetLocHist_Click(object sender, EventArgs e)
        {
            obj_info.clear_hist();
        }

        private void btnGetLocHist_Click(object sender, EventArgs e)
        {
            disp_substrate_info.disp_DshLocHist(ref obj_info);
            OutLog("");
        }

        private void btnAddLocHist_Click(object sender, EventArgs e)
        {
            int ei = obj_info.add_hist(cbHLocId.Text, txtTimeIn.Text, txtTimeOut.Text);
            OutLog(" obj_info.add_hist() ei = " + ei.ToString());
        }

        private void btnGetHistCount_Click(object sender, EventArgs e)
        {
            OutLog(" obj_info.hist_count = " + obj_info.hist_count.ToString());
        }

        private void txtTimeIn_DoubleClick(object sender, EventArgs e)
        {
            DshLocHist obj_lochist = new DshLocHist();
            txtTimeIn.Text = obj_lochist.GetTime();
        }

        private void txtTimeOut_DoubleClick(object sender, EventArgs e)
        {
            DshLocHist obj_lochist = new DshLocHist();
            txtTimeOut.Text = obj_lochist.GetTime();
        }

        private static int loc_no = 0;

        private void txtHLocId_DoubleClick(object sender, EventArgs e)
        {
            loc_no++;
            cbHLocId.Text = "LOCID-" + loc_no.ToString();
        }

        private void setup_subst_info()
        {
            // SUBST ID
            string log_meas_id = txtAcqID.Text;
            string wafer_lot_id = txtLotId.Text;
            string location_id = cbSubstLoc.Text;
            string source_loc = cbSource.Text;
            string dest_loc = cbDest.Text;
            string batch_loc = txtBatchLocID.Text;
            string pos_in_batch = txtPosInBatch.Text;
            int state = cbStatus.SelectedIndex;
            int material_status = cbMaterialStatus.SelectedIndex;
            int proc_state = cbProcState.SelectedIndex;
            int loc_state = cbLocState.SelectedIndex;
            int usage = cbUsage.SelectedIndex;
            int subst_type = cbType.SelectedIndex;
            int id_status = cbIdStatus.SelectedIndex;

            // init_set's parameter order: id_status, material_status, proc_state, state, loc_state, usage, type.
            obj_info.init_set(cbId.Text, log_meas_id, wafer_lot_id,
                        location_id,
                        source_loc, dest_loc, batch_loc,
                        pos_in_batch,
                        id_status, material_status, proc_state, state, loc_state,
                        usage, subst_type);
        }

        //State関連のリストボックス・セットアップ
        private void setup_state_list()
        {
            //サブストの状態リスト
            cbStatus.Items.Clear();
            cbStatus.Items.Add("AtSource");
            cbStatus.Items.Add("AtWork");
            cbStatus.Items.Add("AtDestination");
            cbStatus.SelectedIndex = 0;

            //適用材料状態　リスト (現時点で未定)
            cbMaterialStatus.Items.Clear();
            cbMaterialStatus.Items.Add("State-0");
            cbMaterialStatus.Items.Add("State-1");
            cbMaterialStatus.Items.Add("State-2");
            cbMaterialStatus.SelectedIndex = 0;

            //処理状態　リスト
            cbProcState.Items.Clear();
            cbProcState.Items.Add("NeedsProcessing");
            cbProcState.Items.Add("InProcess");
            cbProcState.Items.Add("Processed");
            cbProcState.Items.Add("Aborted");
            cbProcState.Items.Add("Stopped");
            cbProcState.Items.Add("Rejected");
            cbProcState.Items.Add("Lost");
            cbProcState.SelectedIndex = 0;

            //ロケーション状態　リスト
            cbLocState.Items.Clear();
            cbLocState.Items.Add("Unoccupied");
            cbLocState.Items.Add("Occupied");
            cbLocState.SelectedIndex = 0;

            //用途　リスト
            cbUsage.Items.Clear();
            cbUsage.Items.Add("Product");
            cbUsage.Items.Add("Test");
            cbUsage.Items.Add("Filler");
            cbUsage.SelectedIndex = 0;

            //サブストレートのID種類　リスト
            cbType.Items.Clear();
            cbType.Items.Add("Wafer");
            cbType.Items.Add("FlatPanel");
            cbType.Items.Add("CD");
            cbType.Items.Add("Mask");
            cbType.SelectedIndex = 0;

            //サブストレートのID状態　リスト
            cbIdStatus.Items.Clear();
            cbIdStatus.Items.Add("NotConfirmed");
            cbIdStatus.Items.Add("WaitingForHost");
            cbIdStatus.Items.Add("Confirmed");
            cbIdStatus.Items.Add("ConfirmationFailed");
            cbIdStatus.SelectedIndex = 0;

            //サブストレートの位置　リスト
            cbSubstLoc.Items.Clear();
            for (int i = 0; i <= 9; i++)
            {
                cbSubstLoc.Items.Add("LOC-" + i.ToString());
            }
            cbSubstLoc.SelectedIndex = 2;

            //サブストレートのhist位置　リスト
            cbHLocId.Items.Clear();
            for (int i = 0; i <= 9; i++)
            {
                cbHLocId.Items.Add("LOC-" + i.ToString());
            }
            cbHLocId.SelectedIndex = 2;

            //サブストレートの移動元　リスト
            cbSource.Items.Clear();
            for (int i = 0; i <= 9; i++)
            {
                cbSource.Items.Add("LOC-" + i.ToString());
            }
            cbSource.SelectedIndex = 0;

            //サブストレートの移動先　リスト
            cbDest.Items.Clear();
            for (int i = 0; i <= 9; i++)
            {
                cbDest.Items.Add("LOC-" + i.ToString());
            }
            cbDest.SelectedIndex = 3;
        }

        private string get_and_set_time()
        {
            //時刻を取得する
            DshLocHist loc_hist = new DshLocHist();
            return loc_hist.GetTime();
        }

        private void btnUpdateIn_Click(object sender, EventArgs e)
        {
            txtTimeIn.Text = get_and_set_time();
        }

        private void btnUpdateOut_Click(object sender, EventArgs e)
        {
            txtTimeOut.Text = get_and_set_time();
        }

        private void txtTimeIn_DoubleClick_1(object sender, EventArgs e)
        {
            txtTimeIn.Text = get_and_set_time();
        }

        private void txtTimeOut_DoubleClick_1(object sender, EventArgs e)
        {
            txtTimeOut.Text = get_and_set_time();
        }
    }
}
