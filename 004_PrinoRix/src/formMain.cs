/*
 * Runs the main window of a demo that drives the ObdeLia GEM engine as either host or equipment.
 * Engine Start creates one DshEngine, and Eq Start then builds one DshEquipment session in the
 * eq_class slot chosen by cbEqid. That session is started, its IDs are reserved and its messages
 * are registered, and then it is polled. Library callbacks and the WP workers never touch controls
 * directly: they send custom window messages to h_main, and WndProc turns those into lamp colours
 * and button states. Calls must follow the order Engine Start, Eq Start, Enable, then Eq Stop and
 * Engine Stop, because each handler relies on objects the previous one created and the buttons are
 * enabled to match that order.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Threading;
using ObdeLia;
using System.IO;
using System.Diagnostics;

namespace PrinoRix
{
	public partial class formMain : System.Windows.Forms.Form
	{
        // control add
        private System.Windows.Forms.GroupBox grboxComm;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button lampGEMconnection;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button lampHSMS;
        private System.Windows.Forms.GroupBox groupBox2;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.Label label10;
        internal System.Windows.Forms.ComboBox cbFormat;
        internal System.Windows.Forms.ComboBox cbSide;
        internal   System.Windows.Forms.Label label6;
        internal   System.Windows.Forms.Label labEqid;
        internal System.Windows.Forms.ComboBox cbEqid;
        internal System.Windows.Forms.ComboBox cbBackup;
        internal System.Windows.Forms.Button btnEqStop;
        internal System.Windows.Forms.Button btnEqStart;
        internal System.Windows.Forms.Button btnStop;
        internal System.Windows.Forms.Button btnStart;
        private System.Windows.Forms.GroupBox groupBox3;
        internal System.Windows.Forms.ComboBox cbCeDisp;
        internal System.Windows.Forms.ComboBox cbBlock;
        internal   System.Windows.Forms.Label label3;
        internal   System.Windows.Forms.Label label5;
        private System.Windows.Forms.GroupBox groupBox4;
        internal System.Windows.Forms.GroupBox groupBox13;
        internal System.Windows.Forms.Button btnCkBackup;
        internal System.Windows.Forms.ComboBox cbInfo;
        internal System.Windows.Forms.Button btnAck;
        internal System.Windows.Forms.Button btnDebug;
        internal System.Windows.Forms.Button btnGC;
        internal System.Windows.Forms.Button btnSN;
        private System.Windows.Forms.GroupBox grbOperation;
        internal System.Windows.Forms.Button btnSpool;
        internal System.Windows.Forms.Button btnSubst;
        internal System.Windows.Forms.Button btnPrj;
        internal System.Windows.Forms.Button btnCj;
        internal System.Windows.Forms.Button btnCar;
        internal System.Windows.Forms.Button btnRcp;
        internal System.Windows.Forms.Button btnPp;
        internal System.Windows.Forms.Button btnRp;
        internal System.Windows.Forms.Button btnDv;
        internal System.Windows.Forms.Button btnSv;
        internal System.Windows.Forms.Button btnEc;
        internal System.Windows.Forms.Button btnLimit;
        internal System.Windows.Forms.Button btnTrace;
        internal System.Windows.Forms.Button btnV;
        internal System.Windows.Forms.Button btnAl;
        internal System.Windows.Forms.Button btnCe;
        private System.Windows.Forms.GroupBox grbScienario;
        internal System.Windows.Forms.Button btnMonitor;
        internal System.Windows.Forms.Button btnState;
        internal System.Windows.Forms.Button btnWpStop;
        internal System.Windows.Forms.Button btnLoadStop;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Button lampUnload;
        private System.Windows.Forms.Button lampProc;
        private System.Windows.Forms.Button lampLoad;
        internal System.Windows.Forms.Button btnWpStart;
        internal System.Windows.Forms.Button btnMsgSend;
        internal System.Windows.Forms.Button btnPort;
        internal System.Windows.Forms.Button btnS2F49;
        internal System.Windows.Forms.Button btnS3F17;
        internal System.Windows.Forms.Button btnS2F41;
        internal   System.Windows.Forms.Button btnTermMsg;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.GroupBox grbComm;
        internal   System.Windows.Forms.Button btnDisable;
        internal   System.Windows.Forms.Button btnCancel;
        internal   System.Windows.Forms.Button btnEnable;
        internal  System.Windows.Forms.Timer timer2;
        internal  System.Windows.Forms.Timer timer_hsms;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.Timer timer3;
        private System.Windows.Forms.Timer timer4;
        internal System.Windows.Forms.Button btnFocusLog;
        internal System.Windows.Forms.Button btnFpp;
        internal System.Windows.Forms.Button btnHSMSMon;
        private System.Windows.Forms.Button btnFreeTrid;

        // variables
        private const string side_file = @"side.txt";
        private const string backup_file = @"backup.txt";

        [DllImport("DshGemLib64.dll")]
        public static extern void DshSetMemLeakCkFlag(int flag);

        /// <summary>
        /// Created fresh by btnStart_Click and disposed by btnStop_Click, so it is null, or already
        /// disposed, whenever the Start button is enabled.
        /// </summary>
        private DshEngine gem_class;

        /// <summary>
        /// Current equipment slot, 0 to 7, taken from cbEqid. Most handlers index eq_class and the
        /// formid arrays with it, so child windows and commands always act on the last slot started
        /// or stopped.
        /// </summary>
        public int eqid;
        /// <summary>
        /// 0 selects host and 1 selects equipment, matching the two cbSide items. It is overwritten
        /// from cbSide when the engine starts and is read by ck_host, ck_equip and get_side.
        /// </summary>
        public int SIDE = 1;

        public string BASE_DIR;

        /// <summary>
        /// Static handle and instance let the static callbacks reach this window, because they
        /// cannot use this. h_main is the target of every SendMessage that WndProc handles.
        /// </summary>
        public static formMain fm;
        public static IntPtr h_main;
        public static int disp_ce_mode;

        /// <summary>
        /// One DshEquipment per slot. A null entry means no session exists for that eqid, and Eq
        /// Start and Eq Stop test exactly that.
        /// </summary>
        private DshEquipment[] eq_class = new DshEquipment[8];
        private const int ERROR_ALREADY_EXISTS = 183;
        private static int sys_err = 0;

        /// <summary>
        /// Nonzero marks a slot whose session has fully started. btnEnable_Click requires it,
        /// btnStop_Click loops over it, and btnEqStop_Click scans it to decide whether any session
        /// is left.
        /// </summary>
        public static int[] active_eq_tab = new int[8];

        /// <summary>
        /// Indexed by slot: entry n names equip0n.cnf or host0n.cnf, and set_eq_cnf_file_list fills
        /// both arrays at load.
        /// </summary>
        private string[] eq_cnf_file_list = new string[8];
        private string[] host_cnf_file_list = new string[8];
        /// <summary>
        /// Guards formMain_Load. It is 0 before the first load, becomes 1 during setup and 2
        /// afterwards, and FormClosing sets it back to 0.
        /// </summary>
        private int xtag = 0;
        private int[] HSMS_state = new int[8];
        public formHsmsState fhsms = null;

        /// <summary>
        /// Poller started with the engine and stopped before the engine stops. Its static
        /// poll_event is handed to each session's start_poll.
        /// </summary>
        public poll poll_class = new poll();
        /// <summary>
        /// CE and AL id lists per slot. setup_eq_info_list rebuilds the entry for the current eqid
        /// on every successful Eq Start.
        /// </summary>
        public DshIdList[] ceid_list = new DshIdList[8];
        public DshIdList[] alid_list = new DshIdList[8];

        private int s1f13_send = 0;

        private formSendReq f_SendReq;

        // ＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊
        //      コールバック ＊＊＊＊＊＊＊＊＊＊＊                                     ＊
        // ＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊
        // enable callback
        private static PrilavelCallback.callback_enable cback_enable = new PrilavelCallback.callback_enable(callback_enable);

        // disable callback
        private static PrilavelCallback.callback_disable cback_disable = new PrilavelCallback.callback_disable(callback_disable);


        /// <summary>
        /// Handle of the named single-instance mutex. It is kept open for the life of the app and
        /// released only by close_app_mutex.
        /// </summary>
        private static IntPtr app_mutex = (IntPtr)0;

        /// <summary>
        /// The three WP workers are created by btnWpStart_Click. f_WpLoad doubles as the "scenario
        /// running" flag that btnWpStop_Click tests, and f_monitor must exist before
        /// init_control_access runs.
        /// </summary>
        public static WpLoad f_WpLoad=null;
        public static WpProc f_WpProc=null;
        public static WpUnload f_WpUnload=null;
        public static formMonitor f_monitor = null;

        private StreamWriter strmW;
        private StreamReader strmR;

        public formDebug f_debug = null;

        /// <summary>
        /// Default 1 matches cbBlock index 1, the blocking wait mode. Load sets the same index
        /// through cbBlock_SelectedIndexChanged.
        /// </summary>
        public int block_mode=1;

        /// <summary>
        /// Custom window message numbers that the static callbacks send to h_main. WndProc switches
        /// on WM_btn and WM_comm_state.
        /// </summary>
        private const int WM_btn = 3000;
        private const int WM_comm_state = 3001;
        private const int WM_s6f11_count = 3002;
        private const int WM_s5f1_count = 3003;

        /// <summary>
        /// WParam values for WM_btn that choose which communication button WndProc changes. LParam
        /// then gives the new Enabled state.
        /// </summary>
        private const int BTN_ENABLE = 0;
        private const int BTN_CANCEL = 1;
        private const int BTN_DISABLE = 2;

        private const string LogMonEXE = @"..\logmon2\logmon2.exe";

        /// <summary>
        /// Instance copy of the cbCeDisp index, updated on every selection change and returned by
        /// get_ce_disp_mode.
        /// </summary>
        private int ce_disp_mode = 1;


        // constructor
		public formMain()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
		}


        // form load
		private void formMain_Load(System.Object sender, System.EventArgs e)
		{
            //
            // フォーム ロード
            //
            if (xtag != 0) return;
            // Any nonzero xtag returns at once, so the setup below runs only once per open of the
            // form.
            xtag += 1;

            fm = this;
            fm = this;
            h_main = this.Handle;

            BASE_DIR = System.Environment.CurrentDirectory;

            this.Left = 0;
            this.Top = 0;

            btnStart.Focus();

            // xtag is always 1 here, so formIntro is shown modally and the rest of the setup waits
            // until it is closed.
            if (xtag == 1)
            {
                formIntro fi = new formIntro();
                fi.ShowDialog();
            }
            xtag = 2;

            // read_side returns only 0 or 1, which are valid indexes for the two cbSide items,
            // host and equipment.
            cbSide.SelectedIndex = read_side();
            // Setting the index raises cbBlock_SelectedIndexChanged, which copies 1 into
            // block_mode.
            cbBlock.SelectedIndex = 1;
            // Enables Start and disables the engine, equipment, communication and information
            // buttons and the WP group, so nothing can reach gem_class before it exists.
            btn_control(false);

            // APP 二重起動チェック
            if (check_multiple_app_start())
            {
                // Another process already holds the named mutex. sys_err = 1 makes btnStart_Click
                // return at once and makes FormClosing skip the mutex release and the log close,
                // since neither the log window nor the mutex ownership was set up on this path.
                System.Windows.Forms.MessageBox.Show("DshEngine APP二重起動です。\nｴﾝｼﾞﾝを起動できません。終了させてください。");
                sys_err = 1;
            }
            else
            {
                // The log window is built first because DshLog.init_log takes its handle, and
                // OutLog, used everywhere afterwards, writes through DshLog.
                formid.fLog = new formLog();
                formid.fLog.fm = this;
                this.set_form_prop(formid.fLog);
                formid.fLog.tag = 0;
                formid.fLog.Show();

                // set log window 
                DshLog.init_log(formid.fLog.Handle);

                // The lamps start black, replacing the designer's yellow and lime. Each lamp later
                // turns lime only when a callback or WP message reports activity.
                lampGEMconnection.BackColor = Color.Black;
                lampHSMS.BackColor = Color.Black;
                lampLoad.BackColor = Color.Black;
                lampProc.BackColor = Color.Black;
                lampUnload.BackColor = Color.Black;
                // Shifts the main form right by the log window's width so the two windows sit side
                // by side.
                this.Left = formid.fLog.Width;

                // The debug form is created and shown once, then hidden. btnDebug_Click only makes
                // it visible again, and FormClosing closes it.
                f_debug = new formDebug();
                f_debug.Show();
                f_debug.Visible = false;


                // ログの持ち方
                ObdeLia.DshEngine.set_common_log_mode(2, 6);

                // reset active eq tab
                this.reset_active_eq_tab();

                this.cbBackup.SelectedIndex = read_backup();

                // error名ファイルの読み込み
                HSMS.init_icode_name();

                // eq.cnfファイルリストの作成
                this.set_eq_cnf_file_list();

                // Index 1 is the detailed display. The assignment fires
                // cbCeDisp_SelectedIndexChanged, which sets ce_disp_mode. The static disp_ce_mode
                // copies the index only here and is what get_s6f11_disp_mode returns.
                cbCeDisp.SelectedIndex = 1;
                disp_ce_mode = cbCeDisp.SelectedIndex;

                cbInfo.SelectedIndex = 0;

                formAckSet.restore_ack_list();

                this.Left = formid.fLog.Width;

                OutLog("***** ObdeLia Library Demo Program Start *****\n");
            }
        }

        // from close
		private void formMain_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
            // dshgemlib のｴﾝｼﾞﾝが停止済みでない場合
            if (btnStart.Enabled == false)
            {
                // btnStart is disabled exactly while an engine exists, so closing is refused until
                // Engine Stop has run.
                e.Cancel = true;
                System.Windows.Forms.MessageBox.Show("ｴﾝｼﾞﾝを停止してから終了してください。");
            }
            else
            {
                // The mutex and the log window exist only when the single-instance check passed at
                // load.
                if (sys_err == 0)
                {
                    this.close_app_mutex();
                    formid.fLog.tag = 2;
                    formid.fLog.Close();
                }

                // Saved on every close so the next load restores the same side and backup choice.
                this.save_side();
                this.save_backup();

                if( f_debug != null )
                {
                    formDebug.close_enable = true;
                    f_debug.Close();
                }

                // Resets the load guard so formMain_Load performs its setup again if the form is
                // loaded anew.
                xtag = 0;
            }
        }

        // quit button click
		private void btnQuit_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		/// <summary>
		/// Gives a child window the main icon, removes its maximize box and fixes its border so it
		/// cannot be resized.
		/// </summary>
		public void set_form_prop(System.Windows.Forms.Form f)
		{
        	f.Icon = this.Icon;
        	f.MaximizeBox = false;
        	f.FormBorderStyle =  System.Windows.Forms.FormBorderStyle.FixedSingle;
		}

		/// <summary>
		/// fmt_index is 4 or 2, as mapped from cbFormat in btnStart_Click. Only 2 switches the
		/// eight ID kinds to U2 and logs the result, while 4 leaves the engine defaults and logs
		/// only the "before" dump.
		/// </summary>
		private void setup_data_format( int fmt_index )
		{
			this.OutLog( "** data format before setting" );
			show_data_format();

			if( fmt_index == 2 )
			{			
				gem_class.set_data_format( DshEngine.DATA_ID_ALID, DshEngine.SECS2_ITEM_FORMAT_U2 );
				gem_class.set_data_format( DshEngine.DATA_ID_RPTID, DshEngine.SECS2_ITEM_FORMAT_U2 );
				gem_class.set_data_format( DshEngine.DATA_ID_CEID, DshEngine.SECS2_ITEM_FORMAT_U2 );
				gem_class.set_data_format( DshEngine.DATA_ID_VID, DshEngine.SECS2_ITEM_FORMAT_U2 );
				gem_class.set_data_format( DshEngine.DATA_ID_SVID, DshEngine.SECS2_ITEM_FORMAT_U2 );
				gem_class.set_data_format( DshEngine.DATA_ID_ECID, DshEngine.SECS2_ITEM_FORMAT_U2 );
				gem_class.set_data_format( DshEngine.DATA_ID_DVVALNAMEID, DshEngine.SECS2_ITEM_FORMAT_U2 );
				gem_class.set_data_format( DshEngine.DATA_ID_DATAID, DshEngine.SECS2_ITEM_FORMAT_U2 );
				
				this.OutLog( "** data format after setting" );
				show_data_format();
			}
			
			// Runs for both formats. show_data_format does not list SV_VALUE, so neither dump
			// shows this setting.
			gem_class.set_data_format( DshEngine.DATA_ID_SV_VALUE, DshEngine.SECS2_ITEM_FORMAT_U4 );
		}

		/// <summary>
		/// Logs the numeric format code that get_data_format returns for each of eight ID kinds,
		/// one line per kind.
		/// </summary>
		private void show_data_format()
		{
			int fmt;

            this.OutLog("");
            this.OutLog("----- Data Format ------------------------\n");

			fmt = gem_class.get_data_format( DshEngine.DATA_ID_VID );
			this.OutLog(" VID format    = " + fmt);
						
			fmt = gem_class.get_data_format( DshEngine.DATA_ID_ECID );
			this.OutLog(" ECID format   = " + fmt);

			fmt = gem_class.get_data_format( DshEngine.DATA_ID_SVID );
			this.OutLog(" SVID format   = " + fmt);

			fmt = gem_class.get_data_format( DshEngine.DATA_ID_DVVALNAMEID );
			this.OutLog(" DVID format   = " + fmt);

			fmt = gem_class.get_data_format( DshEngine.DATA_ID_ALID );
			this.OutLog(" ALID format   = " + fmt);

			fmt = gem_class.get_data_format( DshEngine.DATA_ID_RPTID );
			this.OutLog(" RPID format   = " + fmt);

			fmt = gem_class.get_data_format( DshEngine.DATA_ID_CEID );
			this.OutLog(" CEID format   = " + fmt);

			fmt = gem_class.get_data_format( DshEngine.DATA_ID_DATAID );
			this.OutLog(" DATAID format = " + fmt);
		}

		// start button click
		private void btnStart_Click(object sender, System.EventArgs e)
		{
			if( sys_err != 0 ) return;

            // Index 0 is host and 1 is equipment. It picks the comm definition file below and,
            // through ck_equip, the config list used at Eq Start.
            SIDE = cbSide.SelectedIndex;
            btnStart.Enabled = false;
            btnStop.Enabled = true;

            // A new engine is created for every Start. Both the failure branch below and
            // btnStop_Click dispose it.
            gem_class = new DshEngine();

            if (SIDE == 0) // host
            {
                gem_class.comm_file = @"c:\dshgemlib-64\cnf\comm_host.def";
            }
            else
            {
                gem_class.comm_file = @"c:\dshgemlib-64\cnf\comm_eq.def";
            }

            gem_class.common_log_path = @"c:\dshgemlib-64\logx\";
            gem_class.common_log_file = @"common.log";
            PrilavelDebug.set_log_form_handle(formid.fLog.Handle);
            PrilavelDebug.set_WM(WM_comm_state);

            gem_class.max_eqid = 2;
            gem_class.common_log_max_line = 100000;

            this.OutLog("***** DshGemLib Engine Calss Library Start *****\n");
            // The engine counts as started only when start returns 0. Any other value disposes the
            // engine and restores the Start and Stop buttons.
            int ei = gem_class.start();
            this.OutLog("  ** gem_class.start() ei = " + ei + "\n");
            if (ei == 0)
            {
                DshEngine.mdln_len_free(1);

                // Index 0 ("U4") maps to 4. Any other index, including -1 when nothing is
                // selected, maps to 2 and makes setup_data_format switch the ID formats to U2.
                int fmt = this.cbFormat.SelectedIndex;
                if (fmt == 0) fmt = 4; // std fmt
                else fmt = 2; // sample fmt

                this.setup_data_format(fmt);

                // Engine-wide value in milliseconds, logged so the setting in use is visible.
                DshEngine.rsp_sent_wait_time = 5000;
                this.OutLog("  ** rsp_sent_wait_time = " + DshEngine.rsp_sent_wait_time + " ms");

                btnEqStart.Enabled = true;
                btnEqStart.Focus();

                // Polling starts only after a successful engine start. btnStop_Click stops it
                // before calling gem_class.stop.
                poll_class.start_poll();

            }
            else
            {
                gem_class.Dispose();
                btnStart.Enabled = true;
                btnStop.Enabled = false;
            }
		}

		// stop button click
		private void btnStop_Click(object sender, System.EventArgs e)
		{
         	// The lamp timer is stopped before the slots are torn down.
         	this.timer_hsms.Enabled = false;

         	// btnEqStop_Click works on the eqid selected in cbEqid, so each active slot is selected
         	// before it is stopped.
         	for( int i = 0 ; i < 8 ; i++ )
         	{
         		if( active_eq_tab[i] != 0 )
         		{	// do equipment stop
         			cbEqid.SelectedIndex = i;
         			this.btnEqStop_Click( sender, e );
         		}
         	}

		    // Order: every session is stopped first, then the poller, then the engine, and the
		    // engine is disposed last.
		    poll_class.stop_poll();

		    gem_class.stop();
            this.timer3.Enabled = false;
            this.timer_hsms.Enabled = false;
    
        	// close all child_windows
        	this.reset_active_eq_tab();

			this.OutLog("  ** gem_class.stop() done\n");
        	btnStart.Enabled = true;
         	btnStop.Enabled = false;
                		
   			// Closes the per-slot child windows of all eight slots, whether or not the slot was
   			// active.
   			for( int i = 0 ; i < 8 ; i++ )
    			this.close_child_window(i);
    		
    		this.btn_control(false);

        	gem_class.Dispose();

        	btnStart.Focus();
        }

		// eq start button click
		private void btnEqStart_Click(object sender, System.EventArgs e)
		{
			if( eq_class[eqid] != null )
			{
				this.OutLog( "!! EQ already active" );
				return;
			}

			// Only reports DshEquipment.msg_free_mode: false means the app must free polled
			// messages, true means the library frees them.
			if( DshEquipment.msg_free_mode == false )
			{
				this.OutLog( "  * poll message memory free mode = false - APP must make free" );
			}
			else
			{
				this.OutLog( "  * poll message memory free mode = true - APP should not make free( free by gemclass )" );
			}
			
         	HSMS_state[eqid] = 1;
            int ei;
            String err = "";

      		// The slot is taken from cbEqid here, and every later step of this handler works on
      		// it.
      		eqid = cbEqid.SelectedIndex;
      		// ck_equip is true only for SIDE 1. Any other SIDE value takes the host branch, with
      		// the host config file and the job list.
      		if( ck_equip() == true )
      		{
	     		eq_class[eqid] = new DshEquipment( eqid, eq_cnf_file_list[eqid], this.cbBackup.SelectedIndex );
				this.btnS3F17.Enabled = false;
				this.btnPort.Enabled = false;
				this.btnS2F41.Enabled = false;
				this.btnS2F49.Enabled = false;
            }
      		else
      		{
     			// On the host side the four command buttons are enabled and the host config for
     			// this slot is used.
     			this.btnS3F17.Enabled = true;
     			this.btnPort.Enabled = true;
     			this.btnS2F41.Enabled = true;
     			this.btnS2F49.Enabled = true;

	     		this.eq_class[eqid] = new DshEquipment( eqid, this.host_cnf_file_list[eqid], this.cbBackup.SelectedIndex );
     			this.setup_host_job_list();

			}
			// A result of 0 means success. err is passed in and logged afterwards.
			ei = eq_class[eqid].start(err);
			this.OutLog( "  * eq_class["+eqid+"].start = " + ei + " err="+err+"\n" );
			
			if( ei == 0 )
			{
				// IDs are reserved only after a successful start. ei then holds setup_eq_start's
				// result, which is negative if any reservation failed.
				ei = this.setup_eq_start();
				this.OutLog( " * setup_eq_start() result = " + ei + "\n" );
			}
			if( ei == 0 )
			{				
				// Registers this slot's SECS-II messages with a helper bound to the new session,
				// then rebuilds its CE and AL id lists.
				SECS2_MsgReg mr = new SECS2_MsgReg( eqid );
				mr.eq_class = eq_class[eqid];
				ei = mr.set_SECS2_msg();
				this.setup_eq_info_list();
				
				// Marks the slot active only after every setup step has passed. Enable, Eq Stop
				// and Engine Stop all test this flag.
				active_eq_tab[eqid] = 1;

				// Polling for this session begins last, after the messages and id lists are in
				// place.
				eq_class[eqid].start_poll( poll.poll_event );

				btnEqStop.Enabled = true;
				this.btn_control(true);

				// btn_control(true) also enables Eq Start, so it is disabled again here. A second
				// Eq Start needs a stop first or another slot.
				this.btnEqStart.Enabled = false;
				this.btnEnable.Focus();

				this.timer_hsms.Interval = 1000;
				this.timer_hsms.Enabled = true;

				this.timer_hsms.Interval = 50;
				this.timer_hsms.Enabled = true;

				this.timer4.Interval = 1000;
                this.timer4.Enabled = true;

                this.btnEnable.Focus();

			}
			else
			{	// stop equip lib
				// On failure the session object is stopped and the slot cleared, so Eq Start can
				// be pressed again.
				btnEqStart.Enabled = true;
				this.eq_class[eqid].stop();
				this.eq_class[eqid].Dispose();
				this.eq_class[eqid] = null;
			}
		}

		// 装置停止ボタン 
		private void btnEqStop_Click(object sender, System.EventArgs e)
		{
   			// The HSMS lamp goes black at once, even when the chosen slot has no session.
   			this.lampHSMS.BackColor = Color.Black;

			// The slot comes from cbEqid. btnStop_Click relies on this by setting cbEqid before
			// each call.
			eqid = cbEqid.SelectedIndex;
			if( eq_class[eqid] == null )
			{
				this.OutLog( "!! EQ not active" );
				return;
			}

			// The WP scenario is stopped first. btnWpStop_Click only resets buttons when no
			// workers are running.
			this.btnWpStop_Click(sender, e);

			// The active flag is cleared before the scan below, so this slot does not count as
			// remaining.
			active_eq_tab[eqid] = 0;

            // The session is stopped, then communication is disabled with uint.MaxValue as the
            // first argument. callback_disable reports the outcome through WndProc.
            eq_class[eqid].stop();

			// do communication disable
			int ei=eq_class[eqid].disable( uint.MaxValue, cback_disable, 0 );
            OutLog(" disable ei = " + ei);

            // Closes only this slot's child windows. Other active slots keep theirs.
            this.close_child_window(eqid);
			this.OutLog("  GemTerminateEquipment() done\n");

			int i;
			// The loop breaks at the first slot still active, so i reaches 8 only when no session
			// remains.
			for( i=0; i<8;i++ )
			{
				if( active_eq_tab[i] != 0 )
				{
					break;
				}
			}

			// With no sessions left but the engine still running, only Eq Start and Engine Stop
			// are usable, and the lamp timers stop.
			if( i >= 8 )
			{
				btn_control(false);
				btnEqStart.Enabled = true;
				this.btnStart.Enabled = false;
				this.btnStop.Enabled = true;

				// stop HSMS state
				this.timer_hsms.Enabled = false;
				this.timer2.Enabled = false;
			}
			
            // Polling stops and the object is disposed after the scan. Setting the slot to null
            // lets Eq Start reuse it.
            eq_class[eqid].stop_poll();
            
     		eq_class[eqid].Dispose();
     		eq_class[eqid] = null;

            lampGEMconnection.BackColor = Color.Black;

            this.btnStop.Focus();
		}

		/// <summary>
		/// Each information button follows one pattern: it creates its window in the formid array
		/// at the current eqid, hands it eqid, applies set_form_prop, shows it, and disables itself
		/// so a second copy cannot be opened from here.
		/// </summary>
		private void btnAl_Click(object sender, System.EventArgs e)
		{
        	formid.fAL[eqid] = new formAL();
        	formid.fAL[eqid].eqid = eqid;
        	this.set_form_prop( formid.fAL[eqid] );
        	formid.fAL[eqid].Show();
			btnAl.Enabled = false;
		}

		private void btnCar_Click(object sender, System.EventArgs e)
		{

        	formid.fCAR[eqid] = new formCAR();
        	formid.fCAR[eqid].eqid = eqid;
        	this.set_form_prop( formid.fCAR[eqid] );
        	formid.fCAR[eqid].Show();
			btnCar.Enabled = false;

		}

		private void btnCe_Click(object sender, System.EventArgs e)
		{
			formid.fCE[eqid] = new formCE();
			formid.fCE[eqid].eqid = eqid;
			formid.fCE[eqid].Show();
			btnCe.Enabled = false;

		}

		private void btnCj_Click(object sender, System.EventArgs e)
		{

        	formid.fCJ[eqid] = new formCJ();
        	formid.fCJ[eqid].eqid = eqid;
        	this.set_form_prop( formid.fCJ[eqid] );
        	formid.fCJ[eqid].Show();
        	btnCj.Enabled = false;


		}

		private void btnDv_Click(object sender, System.EventArgs e)
		{
        	formid.fDV[eqid] = new formDV();
        	formid.fDV[eqid].eqid = eqid;
        	this.set_form_prop( formid.fDV[eqid] );
        	formid.fDV[eqid].Show();
			btnDv.Enabled = false;

		}

		private void btnEc_Click(object sender, System.EventArgs e)
		{
        	formid.fEC[eqid] = new formEC();
        	this.set_form_prop( formid.fEC[eqid] );
        	formid.fEC[eqid].eqid = eqid;
        	formid.fEC[eqid].Show();
			btnEc.Enabled = false;

		}

		private void btnLimit_Click(object sender, System.EventArgs e)
		{
            formid.fLIMIT[eqid] = new formLIMIT();
            formid.fLIMIT[eqid].eqid = eqid;
			this.set_form_prop( formid.fLIMIT[eqid] );
			formid.fLIMIT[eqid].Show();
			btnLimit.Enabled = false;
		}

		private void btnPp_Click(object sender, System.EventArgs e)
		{
		 	formid.fPP[eqid] = new formPP();
		 	formid.fPP[eqid].eqid = eqid;
		 	this.set_form_prop( formid.fPP[eqid] );
		 	formid.fPP[eqid].Show();
			btnPp.Enabled = false;

		}

		private void btnFpp_Click(object sender, System.EventArgs e)
		{
		 	formid.fFPP[eqid] = new formFPP();
		 	formid.fFPP[eqid].eqid = eqid;
		 	this.set_form_prop( formid.fFPP[eqid] );
		 	formid.fFPP[eqid].Show();
			btnFpp.Enabled = false;

		}

		private void btnPrj_Click(object sender, System.EventArgs e)
		{
        	formid.fPRJ[eqid] = new formPRJ();
        	formid.fPRJ[eqid].eqid = eqid;
        	this.set_form_prop( formid.fPRJ[eqid] );
        	formid.fPRJ[eqid].Show();
        	btnPrj.Enabled = false;

		}

		private void btnRcp_Click(object sender, System.EventArgs e)
		{
        	formid.fRCP[eqid] = new formRCP();
        	formid.fRCP[eqid].eqid = eqid;
        	this.set_form_prop( formid.fRCP[eqid] );
        	formid.fRCP[eqid].Show();
			btnRcp.Enabled = false;

		}

		private void btnRp_Click(object sender, System.EventArgs e)
		{
        	formid.fRP[eqid] = new formRP();
        	formid.fRP[eqid].eqid = eqid;
        	this.set_form_prop( formid.fRP[eqid] );
        	formid.fRP[eqid].Show();
			btnRp.Enabled = false;

		}

		private void btnSpool_Click(object sender, System.EventArgs e)
		{
        	formid.fSPOOL[eqid] = new formSPOOL();
        	formid.fSPOOL[eqid].eqid = eqid;
        	this.set_form_prop( formid.fSPOOL[eqid] );
        	formid.fSPOOL[eqid].Show();
        	btnSpool.Enabled = false;

		}

		private void btnSubst_Click(object sender, System.EventArgs e)
		{
        	formid.fSUBST[eqid] = new formSUBST();
        	formid.fSUBST[eqid].eqid = eqid;
        	this.set_form_prop( formid.fSUBST[eqid] );
        	formid.fSUBST[eqid].Show();
        	btnSubst.Enabled = false;

		}

		private void btnSv_Click(object sender, System.EventArgs e)
		{
        	formid.fSV[eqid] = new formSV();
        	formid.fSV[eqid].eqid = eqid;
        	this.set_form_prop( formid.fSV[eqid] );
        	formid.fSV[eqid].Show();
			btnSv.Enabled = false;

		}

		private void btnV_Click(object sender, System.EventArgs e)
		{
       		formid.fV[eqid] = new formV();
       		formid.fV[eqid].eqid = eqid;
       		this.set_form_prop( formid.fV[eqid] );
       		formid.fV[eqid].Show();
			btnV.Enabled = false;

		}

		private void btnTrace_Click(object sender, System.EventArgs e)
		{
      		formid.fTRACE[eqid] = new formTRACE();
      		formid.fTRACE[eqid].eqid = eqid;
        	this.set_form_prop( formid.fTRACE[eqid] );
        	formid.fTRACE[eqid].Show();
			btnTrace.Enabled = false;

		}

		private void btnTermMsg_Click(object sender, System.EventArgs e)
		{
        	formid.fS10F1[eqid] = new formS10F1();
        	formid.fS10F1[eqid].eqid = eqid;
        	this.set_form_prop( formid.fS10F1[eqid] );
         	btnTermMsg.Enabled = false;
			formid.fS10F1[eqid].Show();

		}

		/// <summary>
		/// Unlike the per-slot windows, this window is kept in a single field and receives no eqid.
		/// </summary>
		private void btnMsgSend_Click(object sender, System.EventArgs e)
		{
        	f_SendReq = new formSendReq();
         	btnMsgSend.Enabled = false;
			this.set_form_prop( f_SendReq );

			f_SendReq.Show();

		}

   		/// <summary>
   		/// Works on the current eqid and requires that slot to be active. Otherwise it only logs
   		/// and returns.
   		/// </summary>
   		private void btnEnable_Click(object sender, System.EventArgs e)
   		{
    		// 未スタートの場合
			if( active_eq_tab[eqid] == 0 )
			{
				this.OutLog( "  ?? 装置が開始していません。\n" );
				return;
			}

			// A result of 0 or more means the request was accepted. The final result arrives later
			// through callback_enable.
			int ei = eq_class[eqid].enable( cback_enable, 111 );
			this.OutLog( "  enable() ei = " + ei + "\n" );
			// Yellow marks "enable pending". callback_enable later turns the lamp lime on success
			// or black on failure.
			if( ei >= 0 )
    		{
     			this.btnEnable.Enabled = false;
     			this.btnDisable.Enabled =true;
     			this.btnCancel.Enabled =true;
    			this.lampGEMconnection.BackColor = Color.Yellow;
    		}

    	}

    	// callback enable
    	private static int callback_enable( int eqid, int end_status, uint upara )
   		{
    		// Static callback. It changes no control itself but sends messages to h_main so that
    		// WndProc updates the lamp and buttons.
    		DshLog.log("  ! enable callback() end_status = " + end_status + "\n");

    		// end_status 0 is success: WParam 1 turns the lamp lime, and BTN_CANCEL with LParam 0
    		// disables Cancel.
    		if( end_status == 0 )
    		{
    			dsh_lib.SendMessage( h_main, WM_comm_state, 1, 0 ); 
    			dsh_lib.SendMessage( h_main, WM_btn, BTN_CANCEL, 0 ); 
    		}
    		else
            {
                // On failure the buttons return to the pre-enable state: Enable on (LParam 1),
                // Disable and Cancel off, lamp black.
                dsh_lib.SendMessage(h_main, WM_btn, BTN_ENABLE, 1);
                dsh_lib.SendMessage(h_main, WM_btn, BTN_DISABLE, 0);
                dsh_lib.SendMessage(h_main, WM_btn, BTN_CANCEL, 0);

    			dsh_lib.SendMessage( h_main, WM_comm_state, 0, 0 ); 
    		}
    		return 0;
    	}

		/// <summary>
		/// Only a result of 0 restores the buttons and turns the lamp black. Otherwise the pending
		/// state stays.
		/// </summary>
		private void btnCancel_Click(object sender, System.EventArgs e)
		{
    		int ei = eq_class[eqid].cancel();
    		this.OutLog( "  enbale cancel() ei=" + ei + "\n" );
    		if( ei == 0 )
    		{
     			btnEnable.Enabled = true;
     			btnDisable.Enabled = false;
     			btnCancel.Enabled = false;
    			this.lampGEMconnection.BackColor = Color.Black;
    		}
        }

		private void btnDisable_Click(object sender, System.EventArgs e)
		{
    		int ei = eq_class[eqid].disable( uint.MaxValue, cback_disable, 0 );
    		this.OutLog( " disable() ei=" + ei + "\n" );

         	// Cancel is disabled whatever disable returns. Enable comes back only when the call
         	// returns 0.
         	btnCancel.Enabled = false;
    		if( ei == 0 )
    		{ 
     			btnEnable.Enabled = true;
     			btnDisable.Enabled  = false;
    		}
    	}

    	// callback disable
    	private static int callback_disable( int eqid, int end_status, uint upara )
    	{
    		DshLog.log("  ! disable callback() end_status = " + end_status + "\n");

    		// Success turns the lamp black. Failure turns it lime again, enables Enable and
    		// disables Disable.
    		if( end_status == 0 )
    		{
    			dsh_lib.SendMessage( h_main, WM_comm_state, 0, 0 ); 
    		}
    		else
            {
    			dsh_lib.SendMessage( h_main, WM_comm_state, 1, 0 ); 

                dsh_lib.SendMessage(h_main, WM_btn, BTN_ENABLE, 1);
                dsh_lib.SendMessage(h_main, WM_btn, BTN_DISABLE, 0);
    		}
    		return 0;
    	}

        public void reset_fhsms()
     	{
     		fhsms = null;
    	}    	

    	public int get_s6f11_disp_mode()
    	{
    		return disp_ce_mode;
    	}

   		/// <summary>
   		/// The window object is local, and btnAck stays disabled after it opens.
   		/// </summary>
   		private void btnAck_Click(object sender, System.EventArgs e)
   		{
    		formAckSet f_AckSet = new formAckSet();
    		btnAck.Enabled = false;
    		this.set_form_prop( f_AckSet );
    		f_AckSet.Show();
    	}

   		private void txtCommState_Click(object sender, System.EventArgs e)
   		{
   			if( eq_class[eqid] == null ) return;

   			int state = eq_class[eqid].comm_state;
   		    this.OutLog( "  EQ comm state = " + state + "\r\n" );
   			
   			if( state == 5 )
   			{
   			}
   			else
   			{
   			}
        }
   		
    	private void btnRtc_Click(object sender, System.EventArgs e)
    	{
	    }

    	private void btnPod_Click(object sender, System.EventArgs e)
       	{
       	}

        // S2F41
        private void btnS2F41_Click(object sender, System.EventArgs e)
        {
            formid.fS2F41[eqid] = new formS2F41();
            formid.fS2F41[eqid].eqid = eqid;
            this.set_form_prop(formid.fS2F41[eqid]);
            formid.fS2F41[eqid].Show();

            this.btnS2F41.Enabled = false;
        }

        // S2F49
        private void btnS2F49_Click(object sender, System.EventArgs e)
        {
            formid.fS2F49[eqid] = new formS2F49();
            formid.fS2F49[eqid].eqid = eqid;
            this.set_form_prop(formid.fS2F49[eqid]);
            formid.fS2F49[eqid].Show();

            this.btnS2F49.Enabled = false;
        }
        // S3F17
        private void btnS3F17_Click(object sender, System.EventArgs e)
       	{
			formid.fS3F17[eqid] = new formS3F17();
            formid.fS3F17[eqid].eqid = eqid;
            this.set_form_prop(formid.fS3F17[eqid]);
            formid.fS3F17[eqid].Show();

			btnS3F17.Enabled = false;

		}

    	private void btnPort_Click(object sender, System.EventArgs e)
    	{
           formid.fPORT[eqid] = new formPort();
           formid.fPORT[eqid].eqid = eqid;
           this.set_form_prop(formid.fPORT[eqid]);
           formid.fPORT[eqid].Show();
       
           btnPort.Enabled = false;

       	}
      	// job list setup  only for host
      	private void setup_host_job_list()
      	{
      		// 128-byte unmanaged buffer that JOB_setup_job_list fills with an ANSI error text.
      		IntPtr msg = Marshal.AllocCoTaskMem( 128 );
            // A path starting with a backslash is resolved against the root of the current drive.
            string file = @"\dshgemlib-64\cnf\JobSche.txt";
      		
      		this.OutLog( "  * JobList setup\n" );
      		// A negative result is an error, and the message is read from the buffer as an ANSI
      		// string.
      		if( job_list.JOB_setup_job_list( eqid, file, msg ) < 0 )
      		{
      			this.OutLog( "Job_setup_job_list() error " + Marshal.PtrToStringAnsi( msg ) );
            	this.CrLf();
      		}
      		// The buffer is freed whether the setup succeeded or failed.
      		Marshal.FreeCoTaskMem(msg);
            this.OutLog( "  * JobList setup end\n" );
   		}

   		// side保存/再取得
   		private void save_side()
   		{
   			// side.txt is relative to the current directory, and each save replaces its content
   			// with the index as text.
   			strmW = new StreamWriter( side_file );
   			string str = this.cbSide.SelectedIndex.ToString();
   			strmW.Write( str );
   			strmW.Close();
   		}

   		/// <summary>
   		/// Returns 0 when the file is missing or empty or its first line is "0", and 1 for any
   		/// other integer. For example "1" gives 1 and "3" gives 1, so the result is always a valid
   		/// cbSide index.
   		/// </summary>
   		private int read_side()
   		{
			int val=0;

   			if( File.Exists( side_file ) )
				{
   					strmR = new StreamReader( side_file );
					string buf;

    				if( (buf = strmR.ReadLine()) != null )
				    {
    					if( Convert.ToInt32( buf ) != 0 )
							val = 1;
    				}
					strmR.Close();
    		   }
			   return val;
   		}

   		public int get_side()
   		{
   			return this.SIDE;
   		}
		
    	/// <summary>
    	/// True only for SIDE 0. SIDE values other than 0 and 1 make both ck_host and ck_equip
    	/// false.
    	/// </summary>
    	public bool ck_host()
    	{
    		if( SIDE == 0 ) return true;
			else return false;
    	}
		
    	public bool ck_equip()
    	{
    		if( SIDE == 1 ) return true;
			else return false;
    	}

    	/// <summary>
    	/// Same scheme as save_side: backup.txt holds the cbBackup index, 0 for none and 1 for with
    	/// backup.
    	/// </summary>
    	private void save_backup()
   		{
   			strmW = new StreamWriter( backup_file );
   			string str = this.cbBackup.SelectedIndex.ToString();
   			strmW.Write( str );
   			strmW.Close();
   		}

   		/// <summary>
   		/// Same mapping as read_side: only 0 or 1 is returned, the value used as the backup
   		/// argument of each new DshEquipment.
   		/// </summary>
   		private int read_backup()
   		{
			int val=0;

   			if( File.Exists( backup_file ) )
				{
   					strmR = new StreamReader( backup_file );
					string buf;

    				if( (buf = strmR.ReadLine()) != null )
				    {
    					if( Convert.ToInt32( buf ) != 0 )
							val = 1;
    				}
					strmR.Close();
    		   }
			   return val;
   		}

        /// <summary>
        /// Creates the mutex named by str with initial ownership. The name is shared across
        /// processes, so a second instance finds it already exists.
        /// </summary>
        private bool check_multiple_app_start()
       	{
       		string str = "DSHGEMLIB_APP_MUTEX";

       		app_mutex = dsh_lib.CreateMutex( (IntPtr)0, true, str );
       		// GetLastError must be read right after CreateMutex. Code 183, ERROR_ALREADY_EXISTS,
       		// means the named mutex was already there.
       		int st = dsh_lib.GetLastError();
       		
       		if( st == ERROR_ALREADY_EXISTS ) return true;
       		else return false;
      	}

        /// <summary>
        /// Called only from FormClosing when sys_err is 0, after which the handle field is zeroed.
        /// </summary>
        private void close_app_mutex()
       	{
       		dsh_lib.CloseHandle( app_mutex );
       		app_mutex = (IntPtr)0;
       	}

        /// <summary>
        /// Appends a newline to every entry, so CrLf, which logs "\n", yields two line breaks.
        /// </summary>
        public void OutLog(string str)
       	{
       		DshLog.log( str + "\n" );
       }
 
        public void CrLf()
       	{
            OutLog("\n");
       	}

       	private void reset_active_eq_tab()
       	{
   			for( int i = 0 ; i < 8 ; i++ )
    			active_eq_tab[i] = 0;
   		}

   		/// <summary>
   		/// Slot n maps to equip0n.cnf on the equipment side and host0n.cnf on the host side, both
   		/// in the cnf folder at the current drive's root.
   		/// </summary>
   		private void set_eq_cnf_file_list()
   		{
  			eq_cnf_file_list[0] = @"\dshgemlib-64\cnf\equip00.cnf";
  			eq_cnf_file_list[1] = @"\dshgemlib-64\cnf\equip01.cnf";
  			eq_cnf_file_list[2] = @"\dshgemlib-64\cnf\equip02.cnf";
  			eq_cnf_file_list[3] = @"\dshgemlib-64\cnf\equip03.cnf";
  			eq_cnf_file_list[4] = @"\dshgemlib-64\cnf\equip04.cnf";
  			eq_cnf_file_list[5] = @"\dshgemlib-64\cnf\equip05.cnf";
  			eq_cnf_file_list[6] = @"\dshgemlib-64\cnf\equip06.cnf";
  			eq_cnf_file_list[7] = @"\dshgemlib-64\cnf\equip07.cnf";
  			
  			host_cnf_file_list[0] = @"\dshgemlib-64\cnf\host00.cnf";
  			host_cnf_file_list[1] = @"\dshgemlib-64\cnf\host01.cnf";
  			host_cnf_file_list[2] = @"\dshgemlib-64\cnf\host02.cnf";
  			host_cnf_file_list[3] = @"\dshgemlib-64\cnf\host03.cnf";
  			host_cnf_file_list[4] = @"\dshgemlib-64\cnf\host04.cnf";
  			host_cnf_file_list[5] = @"\dshgemlib-64\cnf\host05.cnf";
  			host_cnf_file_list[6] = @"\dshgemlib-64\cnf\host06.cnf";
  			host_cnf_file_list[7] = @"\dshgemlib-64\cnf\host07.cnf";
   		}

   		/// <summary>
   		/// Fresh lists replace any earlier ones for this slot, and setup_id_list fills them for the
   		/// current eqid.
   		/// </summary>
   		private void setup_eq_info_list()
   		{
   			// alloc classes
			alid_list[eqid] = new DshIdList( 0, 0, 0);
			ceid_list[eqid] = new DshIdList( 0, 0 , 0);
			
			setup_id_list.setup_ce_list( eqid, ceid_list[eqid] );
            setup_id_list.setup_al_list( eqid, alid_list[eqid] );
   		}

   		/// <summary>
   		/// The for loop runs once and serves as a breakable block. The set_reserved calls run in
   		/// order, and the first negative result stops the sequence. stage counts the calls reached.
   		/// The returned ei is the first negative result, or else the last call's value.
   		/// </summary>
   		public int setup_eq_start()
   		{			
   			this.OutLog(" * setup_eq_start()");
			int ei=0;
			int stage=0;
   			// CEID に対して、ReservedCEID を設定する。
   			for(;;)
   			{
				stage++;
				ei = eq_class[eqid].set_reserved_ceid( 0, 2 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_ceid( 1, 999 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_ceid( 2, 15862 );
				if( ei < 0 ) break;

				stage++;
				ei = eq_class[eqid].set_reserved_ecid( 0, 1 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_ecid( 1, 2 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_ecid(2, 512);
				if (ei < 0) break;
				stage++;
				ei = eq_class[eqid].set_reserved_ecid(3, 513);
				if (ei < 0) break;
				stage++;
				ei = eq_class[eqid].set_reserved_ecid(4, 4);
				if (ei < 0) break;
				stage++;
				ei = eq_class[eqid].set_reserved_ecid(5, 7);
				if (ei < 0) break;



				stage++;
				ei = eq_class[eqid].set_reserved_svid( 0, 8192 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_svid( 1, 8193 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_svid( 2, 8231 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_svid( 3, 8233 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_svid( 4, 8232 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_svid( 5, 8240 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_svid( 6, 8234 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_svid( 7, 8250 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_svid( 10, 8251 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_svid( 8, 8252 );
				if( ei < 0 ) break;
				stage++;
				ei = eq_class[eqid].set_reserved_svid( 9, 8253 );
				// The last call's result is not tested: the loop ends here either way, and that
				// value is returned.
				break;
			}

			this.OutLog(" * setup_eq_start() end");
			return ei;
        }
		/// <summary>
		/// Closes each window in the listed formid arrays that exists for slot i.
		/// </summary>
		private void close_child_window( int i )
		{
				if( formid.fS10F1[i] != null ) formid.fS10F1[i].Close();
				if( formid.fAL[i] != null ) formid.fAL[i].Close();
				if( formid.fCAR[i] != null ) formid.fCAR[i].Close();
				if( formid.fCE[i] != null ) formid.fCE[i].Close();
				if( formid.fCJ[i] != null ) formid.fCJ[i].Close();
				if( formid.fDV[i] != null ) formid.fDV[i].Close();
				if( formid.fEC[i] != null ) formid.fEC[i].Close();
				if( formid.fLIMIT[i] != null ) formid.fLIMIT[i].Close();
				if( formid.fPP[i] != null ) formid.fPP[i].Close();
				if( formid.fPRJ[i] != null ) formid.fPRJ[i].Close();
				if( formid.fRCP[i] != null ) formid.fRCP[i].Close();
				if( formid.fRP[i] != null ) formid.fRP[i].Close();
				if( formid.fSPOOL[i] != null ) formid.fSPOOL[i].Close();
				if( formid.fSUBST[i] != null ) formid.fSUBST[i].Close();
				if( formid.fSV[i] != null ) formid.fSV[i].Close();
				if( formid.fTRACE[i] != null ) formid.fTRACE[i].Close();
				if( formid.fV[i] != null ) formid.fV[i].Close();
		}

		// button control to enable/disable
		private void btn_control( bool f )
		{
			// Start is the inverse of f, and every other listed control takes f.
			this.btnStart.Enabled = (f == true) ? false : true;

			this.btnEqStart.Enabled = f;
			this.btnEqStop.Enabled = f;
			this.btnStop.Enabled = f;

			this.btnEnable.Enabled = f;
			this.btnDisable.Enabled = f;
			this.btnCancel.Enabled = f;

			this.btnV.Enabled = f;
			this.btnEc.Enabled = f;
			this.btnSv.Enabled = f;
			this.btnDv.Enabled = f;
			this.btnCe.Enabled = f;
			this.btnRp.Enabled = f;
			this.btnAl.Enabled = f;
			this.btnPp.Enabled = f;
			this.btnFpp.Enabled = f;
			this.btnTrace.Enabled = f;
			this.btnSpool.Enabled = f;
			this.btnLimit.Enabled = f;

			this.btnCar.Enabled = f;
			this.btnPrj.Enabled = f;
			this.btnCj.Enabled = f;
			this.btnRcp.Enabled = f;
			this.btnTermMsg.Enabled = f;
			this.btnSubst.Enabled = f;
			this.btnS2F41.Enabled = f;
            this.btnS2F49.Enabled = f;
			this.btnS3F17.Enabled = f;
			this.btnPort.Enabled = f;

            this.btnMsgSend.Enabled = f;
            // Disabling the group box also disables all the WP buttons and lamps inside it.
            this.grbScienario.Enabled = f;

            if (f)
            {
                this.btnWpStart.Enabled = true;
                this.btnWpStop.Enabled = false;
                this.btnLoadStop.Enabled = false;
                // Monitor is enabled only when no monitor window is open. btnWpStart_Click and
                // btnMonitor_Click both disable it after opening one.
                if (f_monitor == null)
                    this.btnMonitor.Enabled = true;
                else
                    this.btnMonitor.Enabled = false;
            }
		}

		// dshgemlib64.dll の管理メモリ確認
		private void button1_Click(object sender, System.EventArgs e)
		{
            // Logs ObdeLia's managed memory counter, and button2_Click prints the entries still
            // held.
            this.OutLog( "++++++++++ m_count = " + ObdeLia.DshLib.m_count + "+++++\n");
		}

		// 残っているなら、ログファイルへ出力
		private void button2_Click(object sender, System.EventArgs e)
		{
			ObdeLia.DshLib.m_print();
		}


		/// <summary>
		/// Logs the product serial string, then the last-write times of the listed binaries in the
		/// current directory.
		/// </summary>
		private void btnSN_Click(object sender, System.EventArgs e)
		{
			OutLog( "" );
			OutLog( "----- 製品情報 ---------------------\n" );
			String pd = ObdeLia.DshEngine.get_SN();
			OutLog( "  " + pd + "\n" );
			
			OutLog( "" );
			OutLog( "----- File Time Stamp -----" );
			String path = Environment.CurrentDirectory;
			String syspath = Environment.SystemDirectory;

			OutLog("  Current Directory内" );
			this.disp_time_stamp( path, "dshgemlib64.dll" );
			this.disp_time_stamp( path, "obdelia64.dll" );
			this.disp_time_stamp( path, "dshdr2-64.dll" );
			this.disp_time_stamp( path, "dshgemxsn64.dll" );
			this.disp_time_stamp( path, "GemCsDemoV2-64.exe" );
		}

        // ----------------------------------------------------------------
        private void disp_time_stamp( String dir, String fname )
        {
            DateTime date;

            // Pads the name to 20 characters so the times line up. For example, "dshgemlib64.dll"
            // (15 characters) gets 5 trailing spaces.
            String disp_path = fname.PadRight(20, ' ');

            String path = dir + @"\" + fname;
            // A missing file prints "N/A" instead of a time. Times use the current culture's
            // DateTime format.
            if (File.Exists(path))
            {
                date = System.IO.File.GetLastWriteTime(path);
                OutLog("     " + disp_path + " : " + date.ToString());
            }
            else
            {
                OutLog("     " + disp_path + " : N/A");
            }
        }

        private void btnCkBackup_Click_1(object sender, EventArgs e)
        {
            // fname is passed by ref. When the check returns a negative value, its content is
            // logged as the file that failed.
            string fname = "                                  ";
            string dir = "c:\\dshgemlib\\backup0";
            int ei = 0;

            int index = cbInfo.SelectedIndex;
            switch (index)
            {
                case 0:
                    ei = ObdeLia.DshEquipment.check_backup_all(dir, ref fname);
                    this.OutLog(" Backup File Check Result = " + ei);
                    if (ei < 0)
                    {
                        this.OutLog("   error backup file = " + fname);
                    }
                    break;
                case 1:
                    ei = ObdeLia.DshEquipment.check_backup_EC(dir);
                    break;
                case 2:
                    ei = ObdeLia.DshEquipment.check_backup_SV(dir);
                    break;
                case 3:
                    ei = ObdeLia.DshEquipment.check_backup_DV(dir);
                    break;
                case 4:
                    ei = ObdeLia.DshEquipment.check_backup_RP(dir);
                    break;
                case 5:
                    ei = ObdeLia.DshEquipment.check_backup_CE(dir);
                    break;
                case 6:
                    ei = ObdeLia.DshEquipment.check_backup_PP(dir);
                    break;
                case 7:
                    ei = ObdeLia.DshEquipment.check_backup_RCP(dir);
                    break;
                case 8:
                    ei = ObdeLia.DshEquipment.check_backup_CAR(dir);
                    break;
                case 9:
                    ei = ObdeLia.DshEquipment.check_backup_SUBST(dir);
                    break;
                case 10:
                    ei = ObdeLia.DshEquipment.check_backup_PRJ(dir);
                    break;
                case 11:
                    ei = ObdeLia.DshEquipment.check_backup_CJ(dir);
                    break;
            }

            // Index 0 logs its own result above. Every other kind is reported by disp_check_result
            // from DshEquipment's static result fields.
            if (index != 0)
            {
                this.disp_check_result(index, ei);
            }

        }


		/// <summary>
		/// Reads the statics that the last check_backup call set. ei 0 with rec_count 0 means no
		/// backup file, ei ≥ 0 with records lists the details, and a negative ei logs only the
		/// result line.
		/// </summary>
		private void disp_check_result( int x, int ei )
		{
	        this.OutLog("" );
			this.OutLog("  check_backup_" + this.cbInfo.Items[this.cbInfo.SelectedIndex] + "  : result = " + ei );
			if( ei == 0 && ObdeLia.DshEquipment.rec_count == 0 )
			{
					this.OutLog( "    No backup file" );
			}
			else if( ei >= 0  && ObdeLia.DshEquipment.rec_count > 0)
			{
		   		this.OutLog("    Valid FileName : " + ObdeLia.DshEquipment.file_name );
		   		this.OutLog("    Time Stamp     : " + ObdeLia.DshEquipment.time_stamp );
		   		this.OutLog("    # of Records   : " + ObdeLia.DshEquipment.rec_count );
		   		this.OutLog("    Generation     : " + ObdeLia.DshEquipment.generation );
		   }
		}
		
		private void btnS_Click(object sender, System.EventArgs e)
		{
			// Sends the current value, then advances it so the next press cycles through 0, 1, 2,
			// 0, and so on.
			int ei = this.eq_class[eqid].set_S1F13_send( this.s1f13_send );
			OutLog(" s1f13_send set val=" + this.s1f13_send + "  ei=" + ei );
			
			this.s1f13_send++;
			if( this.s1f13_send > 2 ) this.s1f13_send = 0;
		}

		private void btnG_Click(object sender, System.EventArgs e)
		{
			HSMS.D_set_fpt_flag( 0 );
			
			int ei = this.eq_class[eqid].S1F13_send;
			OutLog(" s1f13_send get val=" + ei );			
		}

        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref System.Windows.Forms.Message m)
        {
            bool on;

            // Handles the messages that static callbacks and WP workers send to h_main. Every
            // message, handled or not, also reaches base.WndProc.
            switch (m.Msg)
            {
                case WM_btn:
                    on = true;
                    // LParam 0 disables the button and any other value enables it. WParam chooses
                    // which one, and an unknown WParam changes nothing.
                    if ((int)m.LParam == 0) on = false;

                    switch ((int)m.WParam)
                    {
                        case BTN_ENABLE:
                            this.btnEnable.Enabled = on;
                            break;
                        case BTN_CANCEL:
                            this.btnCancel.Enabled = on;
                            break;
                        case BTN_DISABLE:
                            this.btnDisable.Enabled = on;
                            break;
                    }
                    break;

                // WParam 0 turns the GEM lamp black. Any other value turns it lime.
                case WM_comm_state:
                    if ((int)m.WParam == 0)
                    {
                        this.lampGEMconnection.BackColor = Color.Black;
                    }
                    else
                    {
                        this.lampGEMconnection.BackColor = Color.Lime;
                    }
                    break;
                // Stops all three WP workers, sends REQ_STOP to each attribute and re-arms the
                // Start button.
                case wm_msg.WM_wp_end: // communication error
                    f_WpLoad.stop_load();
                    f_WpProc.stop_proc();
                    f_WpUnload.stop_unload();
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_STOP, 0, 0, (IntPtr)0, (IntPtr)0);
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_STOP, 0, 0, (IntPtr)0, (IntPtr)0);
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_UNLOAD, DshWpInfo.REQ_STOP, 0, 0, (IntPtr)0, (IntPtr)0);

                    this.btnWpStart.Enabled = true;
                    this.btnWpStop.Enabled = false;
                    break;

                case wm_msg.WM_load_lamp:
                    // Each lamp message works alike: WParam 0 turns the lamp black, any other
                    // value lime.
                    if (m.WParam == (IntPtr)0)
                    {
                        lampLoad.BackColor = Color.Black;
                    }
                    else this.lampLoad.BackColor = Color.Lime;
                    break;
                case wm_msg.WM_proc_lamp:
                    if (m.WParam == (IntPtr)0)
                    {
                        lampProc.BackColor = Color.Black;
                    }
                    else this.lampProc.BackColor = Color.Lime;
                    break;
                case wm_msg.WM_unload_lamp:
                    if (m.WParam == (IntPtr)0)
                    {
                        lampUnload.BackColor = Color.Black;
                    }
                    else this.lampUnload.BackColor = Color.Lime;
                    break;
            }

            base.WndProc(ref m);
        }
		
         private void btnTransaction_Click(object sender, System.EventArgs e)
		{
         	// Logs whether each of the four transaction queues of the current slot holds anything,
         	// then the busy send and receive tables.
         	HSMS.D_set_fpt_flag(1);
         	this.OutLog("");
         	this.OutLog("----- Incomplete Transaction on dshgemlib engine");
           int ei = DshEquipment.any_xaction_on_send_req_queue( eqid );
           this.OutLog("    send request = " + ei );
           ei = DshEquipment.any_xaction_on_recv_rsp_queue( eqid );
           this.OutLog("    recv response= " + ei );
           ei = DshEquipment.any_xaction_on_recv_req_queue( eqid );
           this.OutLog("    recv request = " + ei );
           ei = DshEquipment.any_xaction_on_send_rsp_queue( eqid );
           this.OutLog("    send response= " + ei );

           // One 8000-byte buffer is reused for both table dumps, each read as an ANSI string, and
           // freed at the end.
           IntPtr msg = Marshal.AllocCoTaskMem( 8000 ); 
           ei = DshEquipment.get_busy_send_transaction( eqid, msg );
           string str = Marshal.PtrToStringAnsi( msg );
           this.OutLog("----- Send Primary Management Table List");
           this.OutLog( str );
           
           ei = DshEquipment.get_busy_recv_transaction( eqid, msg );
           str = Marshal.PtrToStringAnsi( msg );
           this.OutLog("----- Recv Primary Management Table List");
           this.OutLog( str );           
            
           Marshal.FreeCoTaskMem(msg);
		}

		private void btnDebug_Click(object sender, System.EventArgs e)
		{
			// The debug form already exists from load, so the handler only restyles it and makes
			// it visible.
			this.btnDebug.Enabled = false;
			this.set_form_prop( f_debug );
			f_debug.Visible = true;
		}

		// block mode setting
		private void cbBlock_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Index 0 is the non-blocking callback mode and 1 the blocking wait mode.
			// get_send_mode returns this value.
			this.block_mode = cbBlock.SelectedIndex;
		}
		
        // block mode get 
        public int get_send_mode()
		{
			return this.block_mode;
		}

		private void btnGC_Click(object sender, System.EventArgs e)
		{
			// Forces a full garbage collection on demand.
			System.GC.Collect();
		}

		private void timer_hsms_Tick(object sender, System.EventArgs e)
		{
			// Selection state 0 shows lime and any other value black. The tick reads the session
			// selected by eqid; an empty slot (Eq Stop pressed with an eqid that has no session) is
			// skipped.
			if( eq_class[eqid] == null ) return;
			int st = eq_class[eqid].HSMS_selection_state;
			if( st == 0 ) this.lampHSMS.BackColor = Color.Lime;
			else this.lampHSMS.BackColor = Color.Black;
		}

		private void btnWpStart_Click(object sender, System.EventArgs e)
		{
			// The WP workers run against the slot current when the scenario starts.
			DshWpInfo.eqid = eqid;

            this.btnWpStart.Enabled = false;
            this.btnWpStop.Enabled = true;
            this.btnLoadStop.Enabled = true;

            // Sent to this form's own handle, so WndProc turns all three busy lamps black before
            // the workers start.
            WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 0, 0);
            WinAPI.SendMessage(h_main, wm_msg.WM_proc_lamp, 0, 0);
            WinAPI.SendMessage(h_main, wm_msg.WM_unload_lamp, 0, 0);

            // Clears any end reservation left by the Load Stop button from a previous run.
            DshWpInfo.reset_end_reservation();

            // A monitor must exist before init_control_access, which sends messages to
            // f_monitor.Handle.
            if (f_monitor == null)
            {
                f_monitor = new formMonitor();
                this.set_form_prop(f_monitor);
                f_monitor.Show();
            }
            this.btnMonitor.Enabled = false;

            this.init_control_access();

            // Creates and starts the load, process and unload workers. Only the load stage is then
            // triggered directly.
            f_WpLoad = new WpLoad();
            f_WpLoad.start_load();

            f_WpProc = new WpProc();
            f_WpProc.start_proc();

            f_WpUnload = new WpUnload();
            f_WpUnload.start_unload();

            // After a 10 ms pause, the load request is posted and the load worker's event is set.
            Thread.Sleep(10);
            DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_LOAD, 0, 0, (IntPtr)0, (IntPtr)0);
            f_WpLoad.trigEvent.Set();
		}
		
		private void init_control_access()
		{
			// The control mode is stored in DshWpInfo, written to SV 8235 and then sent to the
			// monitor, in that order.
			int mode = 1; //PB_AUTO
            DshWpInfo.set_control_mode(mode);

            DshSV sv = new DshSV(eqid, 8235);
            sv.set_value(mode);
			WinAPI.SendMessage( f_monitor.Handle, wm_msg.WM_control, mode, 0 );
		
			
			mode = (int)WP_ACCESS_MODE.AUTO;
            DshWpInfo.set_access_mode(mode);
            // One DshSV object is retargeted with set_id, so the access mode is written to SV 8221
            // and then to 8222.
            sv.set_id(8221);
            sv.set_value(mode);
            sv.set_id(8222);
            sv.set_value(mode);
			WinAPI.SendMessage( f_monitor.Handle, wm_msg.WM_access, mode, 0 );
			// The DshSV wrapper is disposed once all three values have been written.
			sv.Dispose();
		}

		private void btnWpStop_Click(object sender, System.EventArgs e)
		{
			// f_WpLoad is non-null only while a scenario runs, so a repeated stop, for example
			// from btnEqStop_Click, only resets the buttons.
			if( f_WpLoad != null)
			{
				f_WpLoad.stop_load();
                f_WpProc.stop_proc();
                f_WpUnload.stop_unload();

     			// disable
                DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_STOP, 0, 0, (IntPtr)0, (IntPtr)0);
                DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_STOP, 0, 0, (IntPtr)0, (IntPtr)0);
                DshWpInfo.send_wp_msg(DshWpInfo.ATTR_UNLOAD, DshWpInfo.REQ_STOP, 0, 0, (IntPtr)0, (IntPtr)0);
                f_WpLoad = null;
			}
            this.btnWpStart.Enabled = true;
            this.btnWpStop.Enabled = false;
 		}

		private void btnLoadStop_Click(object sender, System.EventArgs e)
		{
            // Sets the end reservation that btnWpStart_Click clears. The button stays disabled
            // until WP Start enables it again.
            DshWpInfo.set_end_reservation();
			this.btnLoadStop.Enabled = false;
		}

		private void btnState_Click(object sender, System.EventArgs e)
		{
			OutLog("");
            OutLog("***** WP state *********************");
            OutLog("  load    state    : " + DshWpInfo.get_load_state());
            OutLog("  process state    : " + DshWpInfo.get_proc_state());
            OutLog("  unload state     : " + DshWpInfo.get_unload_state());
			
		}

		private void btnMonitor_Click(object sender, System.EventArgs e)
		{
			// Opens a new monitor, and btn_control keeps this button disabled while f_monitor is
			// non-null.
			f_monitor = new formMonitor();
            this.set_form_prop( f_monitor );
			f_monitor.Show();
			this.btnMonitor.Enabled = false;
		}

		private void timer2_Tick(object sender, System.EventArgs e)
		{
		}

        private void cbCeDisp_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            ce_disp_mode = cbCeDisp.SelectedIndex;
        }


        /// <summary>
        /// Returns the index updated on every cbCeDisp change, unlike get_s6f11_disp_mode, which
        /// returns the copy taken at load.
        /// </summary>
        public int get_ce_disp_mode()
        {
            return ce_disp_mode;
        }

        private void btnFocusLog_Click(object sender, EventArgs e)
        {
            // Activates the log window, then returns focus to the main form.
            formid.fLog.Focus();
            this.Focus();
        }

        private void btnHSMSMon_Click(object sender, EventArgs e)
        {
            // Logs the host name and every IP address, then launches the log monitor only when at
            // least one address exists.
            class_Network ns = new class_Network();
            OutLog(" My Host Name = " + ns.host_name);
            OutLog(" IP count     = " + ns.ip_count);
            for (int i = 0; i < ns.ip_count; i++)
            {
                OutLog("    ip = " + (string)ns.ip_list[i]);
            }

            if (ns.ip_count > 0)
            {
                // The name check strips the extension: "..\logmon2\logmon2.exe" becomes "logmon2",
                // so a running copy is detected and no second one is started.
                if (Process.GetProcessesByName(Path.GetFileNameWithoutExtension(Path.GetFileName(LogMonEXE))).Length == 0)
                {
                    // The first listed IP address is passed as the only argument to the monitor.
                    Process.Start(LogMonEXE, (string)ns.ip_list[0]);
                    OutLog(" ! logmon2.exeを起動しました。");
                }
                else
                {
                    OutLog(" ! logmon2.exe は既に動作中です。");
                }
            }
            else
                OutLog(" ! LogMon2.exeを起動できませんでした。");

        }

        private void btnFreeTrid_Click(object sender, EventArgs e)
        {
            int i1=0;
            int ei=0;

            // D_GetDebugInfo writes its result into i1, and that value is logged as the free trid.
            ei = HSMS.D_GetDebugInfo(1, ref i1);
            this.OutLog("----- dshdr2 :  free trid = " + i1);
        }


    }

}
