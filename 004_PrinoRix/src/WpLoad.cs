/*
 * Runs a carrier load-port sequence on a worker thread, in one of two roles chosen by
 * formMain.get_side(). The equipment-side thread steps through load states and sends an S6F11
 * event report for each step. The host-side thread reacts to incoming S6F11 messages: it reads the
 * carrier ID, builds carrier and recipe objects from job_list and replies with S3F17 carrier
 * actions. Both threads block on trigEvent, take a message from msg_queue through
 * wp_func.wait_msg, read the shared load state from DshWpInfo and act on it. set_state writes that
 * state to both this object and DshWpInfo. Progress goes to a monitor window through synchronous
 * SendMessage calls, and stop_load ends the thread by setting abort_flag and signalling trigEvent.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows.Forms;

/******************************************************************************/
/*  SEMI-CIM PM機能 Load  ファイル： WPLoad.cs                                */
/*  最終更新日： 2012/03/27                                                   */
/******************************************************************************/

namespace PrinoRix
{
    /// <summary>
    /// One instance is registered in DshWpInfo.wp_load by the constructor. Its thread, started by
    /// start_load, owns the state, port and carrier fields below while it runs.
    /// </summary>
    public class WpLoad
    {
        /// <summary>
        /// Used in two ways: as the millisecond delay for Thread.Sleep between steps that need no
        /// new message, and as the state value written by start_load and by the host SOPE_IDLE
        /// case.
        /// </summary>
        private const int K_INTERVAL = 100;

        private formMain fm;

        /// <summary>
        /// Main form handle, refreshed in the constructor and in start_load; it is the target of
        /// the WM_load_lamp on/off messages.
        /// </summary>
        private static IntPtr h_main;

        /// <summary>
        /// Load port of the current cycle; the equipment side takes it from next_port, and the host
        /// side reads it from DshWpInfo.get_port().
        /// </summary>
        private int port;                       //-- port
        private int eqid = 0;
        /// <summary>
        /// Alternates between 1 and 2 each time the equipment side starts a load.
        /// </summary>
        private int next_port;                  //-- next_port
        /// <summary>
        /// Position in the fixed three-entry carrier ID rotation of get_next_carid, kept in the
        /// range 0..2.
        /// </summary>
        private int carid_index;

        private string carid;                   //-- カセット識別子

        /// <summary>
        /// Created when a load thread starts; each set_id call is followed by set_value, so the
        /// pair selects an SV and then writes it.
        /// </summary>
        ObdeLia.DshSV       sv_class;
        ObdeLia.DshCar      car_class;
        DshWpInfo               wp_info;        //-- PM情報クラス

        /// <summary>
        /// AutoResetEvent, so each Set releases one WaitOne and then resets; the host thread swaps
        /// in a fresh instance when it exits.
        /// </summary>
        public System.Threading.AutoResetEvent  trigEvent;  //-- マネージャスレッドへの通知イベント
        public static IntPtr                    h_monitor;  //-- モニター画面ハンドル

        private System.Threading.Thread         thread;     //-- load process thread
        public DshList                          msg_queue;  //-- メッセージキュー
        /// <summary>
        /// Carrier status values written to the SVs by set_SV_value; init_SV_value starts transfer
        /// status at 2 and the rest at 0, and the equipment side sets port association to 1.
        /// </summary>
        public int                              load_transfer_status = 0;
        public int                              load_carid_status = 0;
        public int                              load_slotmap_status = 0;
        public int                              load_port_association_status = 0;
        public int                              load_car_access_status = 0;

        /// <summary>
        /// Last message read by wait_msg. It is not cleared between passes, so a pass that skips
        /// reading (pre_msg_read 1) tests the previous message's code again.
        /// </summary>
        public DshWpInfo.DSH_WP_MSG             qmsg;
        
        public  int state = 0;                  //-- state
        public  int abort_flag = 0;             //-- 中断要求フラグ
        /// <summary>
        /// 1 while either load thread is inside its method, and 0 after it returns.
        /// </summary>
        static  public int active_flag;         //-- 状態フラグ

        /// <summary>
        /// Reads formMain.fm, so the main form must already exist. The initial state goes to
        /// DshWpInfo before anything else is set up.
        /// </summary>
        public WpLoad()
        {
            set_state(DshWpInfo.SOPE_IDLE);
            fm = formMain.fm;
            h_main = fm.Handle;

            trigEvent    = new System.Threading.AutoResetEvent(false);
            msg_queue    = new DshList(16);     //-- キューの最大値
            wp_info      = new DshWpInfo();
            qmsg         = new DshWpInfo.DSH_WP_MSG();
            // Registers this instance as the shared load handler in DshWpInfo.
            DshWpInfo.wp_load = this;

            // The first equipment-side load uses port 1 and carrier ID CARID_01.
            carid_index = 0;
            next_port   = 1;

            init_SV_value();
        }

        //-------------------------------------------------------------------------------
        //  機能：　Loadロボットスレッド中止要求             
        //  引数：　なし
        //  戻り値：なし
        //-------------------------------------------------------------------------------
        public void set_abort_flag()
        {
            // Only raises the flag. A thread blocked in trigEvent.WaitOne keeps waiting until
            // something calls Set, which stop_load does as well.
            abort_flag = 1;
        }

        /// <summary>
        /// Returns a fixed ID from a rotation of three and passes back the position it used. For
        /// example, the first call gives index 0 and "CARID_01" and moves carid_index to 1. The
        /// third call gives index 2 and "CARID_03" and resets carid_index to 0.
        /// </summary>
        private string get_next_carid(ref int index)
        {
            string id = "";

            index = carid_index;
            switch (carid_index)
            {
            case 0: carid_index++; id = "CARID_01"; break;
            case 1: carid_index++; id = "CARID_02"; break;
            case 2: carid_index = 0; id = "CARID_03"; break;
            }
            return id;
        }
        //-------------------------------------------------------------------------------
        //  機能：　Load状態をセットする            
        //  引数：　st: 状態
        //  戻り値：なし
        //-------------------------------------------------------------------------------
        private void set_state(int st)
        {
            // Keeps the local copy and DshWpInfo's load state in step; the thread loops read the
            // state back from DshWpInfo on each pass.
            state = st;
            DshWpInfo.set_load_state(st);
        }


        //-------------------------------------------------------------------------------
        //  機能：　　Loadスレッドを起動する            
        //  引数：　　なし
        //  戻り値： 　なし
        //-------------------------------------------------------------------------------
        public void start_load()
        {
            // Reloads the equipment ID and both window handles on each start, so they reflect
            // DshWpInfo at the moment the thread is launched.
            eqid = DshWpInfo.eqid;
            h_main = fm.Handle;
            h_monitor = DshWpInfo.get_monitor_handle();

            set_state(K_INTERVAL);
            // Side 0 runs the host-side thread after DshWpInfo prepares its job information; any
            // other side runs the equipment-side thread.
            if (fm.get_side() == 0)
            {
                DshWpInfo.setup_job_info();
                thread = new System.Threading.Thread(HOST_load_thread);
            }
            else
            {
                thread = new System.Threading.Thread(EQ_load_thread);
            }
            thread.Start();
        }

        //-------------------------------------------------------------------------------
        //  機能：　EFEM　Load処理スレッド停止要求
        //  引数：
        //  戻り値：
        //-------------------------------------------------------------------------------
        public void stop_load()
        {
            //--スレッドの終了
            abort_flag = 1;
            // Wakes a thread waiting in WaitOne so it can see abort_flag and leave its loop.
            trigEvent.Set();
        }

        //-------------------------------------------------------------------------------
        //  機能：　エラー中断要求
        //  引数：　
        //  戻り値：
        //-------------------------------------------------------------------------------
        void error_abort(string err_str)
        {
            // Every call is made from the equipment thread itself, so the loop ends because the
            // caller's following continue returns to the abort_flag test.
            OutLog(err_str);
            abort_flag = 1;
            trigEvent.Set();
        }

        //-------------------------------------------------------------------------------
        //  機能：　EFEM　Load処理スレッド
        //  引数：　
        //  戻り値：
        //-------------------------------------------------------------------------------
        void EQ_load_thread()
        {
            // The equipment-side loop. Each pass first checks the link, then either waits for a
            // message or, when the previous step set pre_msg_read, sleeps K_INTERVAL ms instead.
            // It then runs the case for the load state held in DshWpInfo, and any state without a
            // case waits for the next message.
            active_flag = 1;
            int err_index = 0;
            int ei=0;
            // Overwritten on each pass by the value read from DshWpInfo before the switch uses it.
            state = K_INTERVAL;
            // When a case sets this to 1, the next pass skips waiting and goes straight to the
            // next state's case after a short sleep. This chains steps that need no new message.
            int pre_msg_read=0;
            sv_class = new ObdeLia.DshSV();
            car_class = new ObdeLia.DshCar();

            this.disp_state("IDLE状態");
            while (abort_flag == 0)
            {
                // Reads the HSMS selection and communication state on every pass. Unless the first
                // is 0 and the second is 5, it sleeps 10 ms and tries again without consuming a
                // message.
                ObdeLia.DshEquipment eq_class = new ObdeLia.DshEquipment(eqid);
                int HSMS_state = eq_class.HSMS_selection_state;
                int comm_state = eq_class.comm_state;
                eq_class.Dispose();
                if (HSMS_state != 0 || comm_state != 5)
                {
                    System.Threading.Thread.Sleep(10);
                    continue;
                }
                if (pre_msg_read == 0)
                {
                    trigEvent.WaitOne();
                    // Checked before reading the queue, so stop_load's Set ends the thread without
                    // taking a message.
                    if (abort_flag != 0)
                        break;
                    err_index = wp_func.wait_msg(ref abort_flag, ref msg_queue, ref qmsg);
                    // A REQ_STOP message ends the thread in the same way as stop_load.
                    if (qmsg.code == DshWpInfo.REQ_STOP) abort_flag = 1;
                    if (abort_flag != 0)
                        break;
                }
                else
                {
                    System.Threading.Thread.Sleep(K_INTERVAL);
                }
                pre_msg_read = 0;
                state = DshWpInfo.get_load_state();
                switch(state)
                {
                // Only REQ_LOAD starts a cycle; any other message goes back to waiting with the
                // state unchanged.
                case DshWpInfo.SOPE_LOAD_IDLE:   //-- Load待機中     S2F41 TransferPort  待ち
                    if (qmsg.code != DshWpInfo.REQ_LOAD)
                        continue;
                    this.init_monitor_display();
                    System.Threading.Thread.Sleep(1000);
                    WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 1, 0);
                    // Alternates ports per cycle: with next_port starting at 1, the cycles use
                    // ports 1, 2, 1, 2 and so on.
                    port = next_port;
                    if (next_port == 1)
                        next_port = 2;
                    else
                        next_port = 1;
                    this.send_monitor_msg(wm_msg.WM_btnResetAll, 0);
                    this.send_monitor_msg(wm_msg.WM_btnLoad, port);
                    DshWpInfo.set_port(port);

                    // The PORTID SV is written before the ReadyToLoad report is sent, and
                    // DshWpInfo.v_portid keeps the same port for the host-side S3F17 content
                    // action.
                    sv_class.set_id(ObdeLia.DshSVID.PORTID);
                    sv_class.set_value(port);
                    DshWpInfo.v_portid = port;
                    ei = this.send_s6f11_wait(ObdeLia.DshCEID.ReadyToLoad);
                    if (ei != 0)
                    {
                        this.error_abort("S6F11 send error CEID = CE_ReadyToLoad");
                        continue;
                    }
                    //--タイマ開始
                    ObdeLia.DshLib.StartPerformanceTimer(0);
                    this.set_state(DshWpInfo.SOPE_LOAD_START);

                    this.disp_state(" Load 開始, ﾛｰﾄﾞ終了待ち");
                    // The next pass, after a K_INTERVAL sleep, runs SOPE_LOAD_START. That case has
                    // no message-code check, so the stale REQ_LOAD in qmsg does not block it.
                    pre_msg_read = 1;
                    break;
                case DshWpInfo.SOPE_LOAD_START:     //-- ロードポートにカセットを注入した時  S2F41 TransferComplete 待ち
                    sv_class.set_id(ObdeLia.DshSVID.PORTID);
                    sv_class.set_value(port);
                    ei = this.send_s6f11_wait(ObdeLia.DshCEID.LoadTransferBlocked);
                    if (ei != 0)
                    {
                        this.error_abort("S6F11 send error CEID = CE_LoadTransferBlocked");
                        continue;
                    }
                    this.set_state(DshWpInfo.SOPE_LOAD_END);
                    this.disp_state(" Load 終了, CarID照合待ち");
                    pre_msg_read = 1;
                    break;

                // Shows "???" as the port text until the carrier ID is assigned in
                // SOPE_READ_CARID.
                case DshWpInfo.SOPE_LOAD_END:     //-- ID照合前                                       //-- CED 3) Transfer開始

                    this.send_monitor_msg(wm_msg.WM_btnLoadEnd, 0);
                    WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 1, port);
                    this.send_monitor_pt_dock(port, "???", " ", " ");
                    ei = this.send_s6f11_wait(ObdeLia.DshCEID.LoadMaterialArrived);
                    if (ei != 0)
                    {
                        this.error_abort("S6F11 send error CEID = CE_LoadMaterialArrived");
                        continue;
                    }
                    this.set_state(DshWpInfo.SOPE_READ_CARID);
                    this.disp_state(" CardID照合開始, ﾎｽﾄ S3F17 ContentMap待ち");
                    System.Threading.Thread.Sleep(K_INTERVAL);
                    pre_msg_read = 1;
                    break;
                // The carrier ID comes from the fixed rotation and not from a reader. The index it
                // returns is sent to the monitor as the WM_carid job index.
                case DshWpInfo.SOPE_READ_CARID:     //--  ID照合完了                                      //-- CED 4) Start Map
                    int job_index = 0;
                    carid = this.get_next_carid(ref job_index);
                    DshWpInfo.set_carid(carid);

                    this.send_monitor_msg(wm_msg.WM_btnVerifyId, 0);
                    this.send_monitor_pt_dock(port, carid, "", "");

                    sv_class.set_id(ObdeLia.DshSVID.CARRIERID);
                    sv_class.set_value(carid);
                    this.send_monitor_msg(wm_msg.WM_carid, job_index);
                    ei = this.send_s6f11_wait(ObdeLia.DshCEID.LoadWaitingForHost);
                    if (ei != 0)
                    {
                        this.error_abort("S6F11 send error CEID = CE_LoadWaitingForHost");
                        continue;
                    }
                    this.set_state(DshWpInfo.SOPE_PORT_ASSOCIATED);
                    this.disp_state("ID照合完了, FOUP ｵｰﾌﾟﾝ待ち");
                    // No pre_msg_read here, so the thread waits for a new message, and
                    // SOPE_PORT_ASSOCIATED acts only on an S3F17 request.
                    break;
                case DshWpInfo.SOPE_PORT_ASSOCIATED:     //-- FOUPオープン待ち                                //-- CED 7) Start FOUPOpen
                    // Any other message leaves the state unchanged and goes back to waiting.
                    if (qmsg.code != DshWpInfo.REQ_MSG_S3F17) continue;

                    // Looks up the carrier named by carid to show its location and usage, then
                    // disposes it.
                    car_class = new ObdeLia.DshCar(carid);
                    this.send_monitor_msg(wm_msg.WM_location, car_class.location);
                    this.send_monitor_msg(wm_msg.WM_usage, car_class.usage);
                    car_class.Dispose();

                    load_port_association_status = 1;
                    // set_SV_value tests this.state, which here holds SOPE_PORT_ASSOCIATED read
                    // from DshWpInfo, to decide whether carrier statuses are also written.
                    set_SV_value();
                    ei = this.send_s6f11_wait(ObdeLia.DshCEID.LoadAssociated);
                    if (ei != 0)
                    {
                        this.error_abort("S6F11 send error CEID = CE_LoadAssociated");
                        continue;
                    }
                    this.set_state(DshWpInfo.SOPE_ID_VERIFY_END);
                    pre_msg_read = 1;
                    break;

                // Sends three reports in order; the first failure aborts the thread and skips the
                // rest.
                case DshWpInfo.SOPE_ID_VERIFY_END:     //-- FOUPオープン完了                                //-- CED 5) Start CarrierIDVerify
                    this.send_monitor_pt_dock(port, "", carid, "");
                    ei = this.send_s6f11_wait(ObdeLia.DshCEID.IdVerifyOK);
                    if (ei != 0)
                    {
                        this.error_abort("S6F11 send error CEID = CE_IdVerifyOK");
                        continue;
                    }
                    ei = this.send_s6f11_wait(ObdeLia.DshCEID.SubstAtSource);
                    if (ei != 0)
                    {
                        this.error_abort("S6F11 send error CEID = CE_SubstAtSource");
                        continue;
                    }
                    ei = this.send_s6f11_wait(ObdeLia.DshCEID.SubstOccupied);
                    if (ei != 0)
                    {
                        this.error_abort("S6F11 send error CEID = CE_SubstOccupied");
                        continue;
                    }
                    this.set_state(DshWpInfo.SOPE_OPEN_FOUP);
                    pre_msg_read = 1;
                    break;

                case DshWpInfo.SOPE_OPEN_FOUP:     //-- CassetteIDVerify完了                              //-- CED 8) Start Foupopen
                    this.send_monitor_msg(wm_msg.WM_btnOpenFoup, 0);
                    ei = this.send_s6f11_wait(ObdeLia.DshCEID.OpenFoup);
                    if (ei != 0)
                    {
                        this.error_abort("S6F11 send error CEID = CE_OpenFoup");
                        continue;
                    }
                    this.set_state(DshWpInfo.SOPE_READ_SLOTMAP);
                    this.disp_state(" FOUPｵｰﾌﾟﾝ完了, SlotMap照合待ち");
                    pre_msg_read = 1;
                    break;

                case DshWpInfo.SOPE_READ_SLOTMAP:     //-- FOUPオープン完了、マッピング開始                   //-- CED 9) Start ContentMap
                    this.send_monitor_msg(wm_msg.WM_btnSlotMap, 0);
                    // The same LoadWaitingForHost event is reported here as in SOPE_READ_CARID.
                    // Without pre_msg_read, the next step waits for the host's S3F17.
                    ei = this.send_s6f11_wait(ObdeLia.DshCEID.LoadWaitingForHost);
                    if (ei != 0)
                    {
                        this.error_abort("S6F11 send error CEID = CE_LoadWaitingForHost");
                        continue;
                    }
                    this.set_state(DshWpInfo.SOPE_SLOTMAP_VERIFY_END);
                    this.disp_state(" SlotMap照合開始, ﾎｽﾄ S3F17 Proceed待ち");
                    break;

                case DshWpInfo.SOPE_SLOTMAP_VERIFY_END:     //-- マッピング開始 OK                               //-- CED 11) 終了
                    if (qmsg.code != DshWpInfo.REQ_MSG_S3F17) continue;
                    ei = this.send_s6f11_wait(ObdeLia.DshCEID.SlotMapVerifyOK);
                    if (ei != 0)
                    {
                        this.error_abort("S6F11 send error CEID = CE_SlotMapVerifyOK");
                        continue;
                    }
                    // Returns to SOPE_LOAD_IDLE and turns the lamp off; the next REQ_LOAD starts a
                    // new cycle with the other port and the next carrier ID.
                    this.set_state(DshWpInfo.SOPE_LOAD_IDLE);
                    WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 0, 0);
                    this.disp_state(" SlotMap照合完了, ﾎｽﾄ Process Program待ち");
                    continue;
                }
            }
            active_flag = 0;
        }


        //-------------------------------------------------------------------------------
        //  機能：　HOST　Load処理スレッド
        //  引数：　
        //  戻り値：
        //-------------------------------------------------------------------------------
        void HOST_load_thread()
        {
            // The host-side loop. It has no link check, and every case except SOPE_IDLE and
            // SOPE_LOAD_IDLE acts only on an S6F11 message, advancing the display and replying to
            // the equipment.
            WP_MSG.setup_load_ce_wp_tab();
            //--スレッド起動
            active_flag = 1;
            int err_index = 0;
            state = K_INTERVAL;
            int pre_msg_read = 0;

            sv_class  = new ObdeLia.DshSV();
            car_class = new ObdeLia.DshCar();

            this.disp_state("IDLE状態");

            // Unlike the equipment side, abort_flag is not tested between WaitOne and wait_msg. A
            // stop therefore takes effect through wait_msg's ref abort_flag or through the test
            // after it.
            while (abort_flag == 0)
            {
                if (pre_msg_read == 0)
                {
                    trigEvent.WaitOne();
                    err_index = wp_func.wait_msg(ref abort_flag, ref msg_queue, ref qmsg);
                    if (qmsg.code == DshWpInfo.REQ_STOP) abort_flag = 1;
                    if (abort_flag != 0)
                        break;
                }
                else
                {
                    System.Threading.Thread.Sleep(K_INTERVAL);
                }
                pre_msg_read = 0;
                state = DshWpInfo.get_load_state();
                switch(state)
                {
                // A load request moves the state to K_INTERVAL and chains one pass, which after
                // the sleep acts on whatever load state DshWpInfo then holds.
                case DshWpInfo.SOPE_IDLE:     //-- Load待機中     S2F41 TransferPort  待ち
                    if (qmsg.code != DshWpInfo.REQ_LOAD)
                        continue;
                    set_state(K_INTERVAL);
                    pre_msg_read = 1;
                    break;
                // Clears the monitor on any message without changing the state.
                case DshWpInfo.SOPE_LOAD_IDLE:    //--  Loadポート選択
                    this.init_monitor_display();
                    break;
                // The state is not advanced in this case; the next state is read from DshWpInfo on
                // a later message.
                case DshWpInfo.SOPE_LOAD_START:     //-- ロードポートにカセットを注入した時  S2F41 TransferComplete 待ち
                    if (qmsg.code != DshWpInfo.REQ_MSG_S6F11)
                        continue;
                    WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 1, 0);
                    port = DshWpInfo.get_port();
                    this.send_monitor_msg(wm_msg.WM_btnLoad, port);
                    //--タイマ開始
                    ObdeLia.DshLib.StartPerformanceTimer(0);

                    this.disp_state(" Load 開始, ﾛｰﾄﾞ終了待ち");
                    break;
                case DshWpInfo.SOPE_LOAD_END:     //-- ID照合前                                       //-- CED 3) Transfer開始
                    if (qmsg.code != DshWpInfo.REQ_MSG_S6F11) 
                        continue;
                    this.send_monitor_msg(wm_msg.WM_btnLoadEnd, 0);
                    WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 1, port);
                    this.send_monitor_pt_dock(port, "???", " ", " ");
                    this.disp_state(" CardID照合開始, ﾎｽﾄ S3F17 ContentMap待ち");
                    System.Threading.Thread.Sleep(K_INTERVAL);
                    break;
                case DshWpInfo.SOPE_READ_CARID:     //-- ID照合                                         //-- CED 4) Start Map
                    if (qmsg.code != DshWpInfo.REQ_MSG_S6F11) 
                        continue;
                    // Reads the carrier ID that the equipment reported through the CARRIERID SV,
                    // copying the ANSI string out before the SV object is disposed.
                    ObdeLia.DshSV sv = new ObdeLia.DshSV(eqid, ObdeLia.DshSVID.CARRIERID);
                    carid = Marshal.PtrToStringAnsi(sv.value);
                    sv.Dispose();

                    DshWpInfo.set_carid(carid);
                    OutLog(" WP SOPE_READ_CARID : carid=" + carid);
                    // Maps the carrier ID to its job, whose fields setup_job_info then loads into
                    // DshWpInfo and the carrier and recipe objects.
                    DshWpInfo.job_index = job_list.JOB_src_job_index(carid);
                    OutLog("???? ReadCarid job_index = " + DshWpInfo.job_index.ToString());
                    // setup_job_info returns abort_flag, which it has already set to 1 when any
                    // job field is missing, so the thread ends on the next loop test.
                    if (setup_job_info(DshWpInfo.job_index) != 0)
                    {
                        abort_flag = 1;
                        continue;
                    }
                    this.send_monitor_msg(wm_msg.WM_btnVerifyId, 0);
                    this.send_monitor_pt_dock(port, carid, "", "");

                    sv_class.set_id(ObdeLia.DshSVID.CARRIERID);
                    sv_class.set_value(carid);
                    this.send_monitor_msg(wm_msg.WM_carid, DshWpInfo.job_index);
                    System.Threading.Thread.Sleep(K_INTERVAL);
                    // Only a negative result aborts: send_S3F17_info_content returns -1 for a
                    // carrier lookup failure or a nonzero CAACK, and otherwise send_wait's own
                    // code.
                    err_index = send_S3F17_info_content(carid);
                    if (err_index < 0)
                    {
                        abort_flag = 1;
                        continue;
                    }
                    this.send_monitor_msg(wm_msg.WM_usage, DshWpInfo.get_usage());
                    this.send_monitor_msg(wm_msg.WM_location, DshWpInfo.get_location());
                    this.set_state(DshWpInfo.SOPE_PORT_ASSOCIATED);
                    this.disp_state("ID照合完了, FOUP ｵｰﾌﾟﾝ待ち");
                    break;
                // Writes the state straight to DshWpInfo without set_state, so this.state keeps
                // the old value until the next pass reads it back. The following message is then
                // handled as SOPE_ID_VERIFY_END.
                case DshWpInfo.SOPE_PORT_ASSOCIATED:     //-- FOUPオープン待ち                                //-- CED 7) Start FOUPOpen
                    if (qmsg.code != DshWpInfo.REQ_MSG_S6F11) 
                        continue;
                    DshWpInfo.set_load_state(DshWpInfo.SOPE_ID_VERIFY_END);
                    continue;
                case DshWpInfo.SOPE_ID_VERIFY_END:     //-- FOUPオープン完了                                //-- CED 5) Start CarrierIDVerify
                    if (qmsg.code != DshWpInfo.REQ_MSG_S6F11) 
                        continue;
                    this.disp_state("ID照合完了, FOUP ｵｰﾌﾟﾝ待ち");
                    this.send_monitor_pt_dock(port, "", carid, "");
                    break;
                case DshWpInfo.SOPE_OPEN_FOUP:     //-- CassetteIDVerify完了                              //-- CED 8) Start Foupopen
                    if (qmsg.code != DshWpInfo.REQ_MSG_S6F11) 
                        continue;
                    this.send_monitor_msg(wm_msg.WM_btnOpenFoup, 0);
                    this.disp_state(" FOUPｵｰﾌﾟﾝ完了, SlotMap照合待ち");
                    break;
                // Sends the S3F17 proceed action after the display update; the state is not
                // changed here.
                case DshWpInfo.SOPE_READ_SLOTMAP:     //-- FOUPオープン完了、マッピング開始                   //-- CED 9) Start ContentMap
                    if (qmsg.code != DshWpInfo.REQ_MSG_S6F11) 
                        continue;
                    this.send_monitor_msg(wm_msg.WM_btnSlotMap, 0);
                    this.disp_state(" SlotMap照合開始, ﾎｽﾄ S3F17 Proceed待ち");
                    System.Threading.Thread.Sleep(K_INTERVAL);
                    err_index = send_S3F17_info_proceed();
                    break;
                // Ends the cycle: back to SOPE_IDLE, lamp off, direction cleared for this port,
                // and a REQ_PROC message queued through DshWpInfo.send_wp_msg for process
                // handling.
                case DshWpInfo.SOPE_SLOTMAP_VERIFY_END:     //-- マッピング開始 OK                               //-- CED 11) 終了
                    if (qmsg.code != DshWpInfo.REQ_MSG_S6F11) 
                        continue;
                    set_state(DshWpInfo.SOPE_IDLE);
                    WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 0, 0);
                    WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 0, port);
                    this.disp_state(" SlotMap照合完了, ﾎｽﾄ Process Program待ち");
                    WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 0, 0);
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_PROC, 0, 0, IntPtr.Zero, IntPtr.Zero);
                    continue;
                }

            }
            //--スレッドの終了
            System.Threading.AutoResetEvent old_event = trigEvent;
            trigEvent = new System.Threading.AutoResetEvent(false);
            old_event.Close();
            active_flag = 0;
        }

        /// <summary>
        /// Resets the monitor fields. A job index of -1 is sent for WM_carid, and port 0 is used
        /// for the port and dock texts. The direct SendMessage and send_monitor_pt_dock run even
        /// when the monitor state is -1.
        /// </summary>
        void init_monitor_display()
        {
            send_monitor_msg(wm_msg.WM_carid, -1);
            send_monitor_msg(wm_msg.WM_rcpid, "");
            send_monitor_msg(wm_msg.WM_prjid, "");
            send_monitor_msg(wm_msg.WM_cjid, "");
            send_monitor_msg(wm_msg.WM_usage, "");
            send_monitor_msg(wm_msg.WM_location, "");
            send_monitor_msg(wm_msg.WM_btnResetAll, 0);
            send_monitor_msg(wm_msg.WM_btnLoad, 0);

            send_monitor_pt_dock(0, " ", " ", " ");
            WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 1, 0);
        }

        /// <summary>
        /// Sends one event report and waits for its result. It logs the event's name from DshCE and
        /// returns send_wait's code, which callers treat as a failure when nonzero.
        /// </summary>
        int send_s6f11_wait(UInt32 ceid)
        {
            ObdeLia.DshS6F11Send ceid_class = new ObdeLia.DshS6F11Send();
            int err_index = ceid_class.send_wait(ceid);
            ObdeLia.DshCE ce_class = new ObdeLia.DshCE(ceid);
            if (err_index == 0)
                OutLog("  s6f11 ceid=" + ceid.ToString() + "  " + ce_class.name);
            else
                OutLog("  s6f11 send error ei=" + err_index.ToString()+ " ceid=" + ceid.ToString() + "  " + ce_class.name);
            ce_class.Dispose();
            return err_index;
        }

        /// <summary>
        /// Skipped when the monitor state is -1. SendMessage does not return until the monitor
        /// window has handled the message, so the load thread waits for it.
        /// </summary>
        void send_monitor_msg(int wm, int wPar)
        {
            if (DshWpInfo.get_monitor_state() == -1)
                return;
            WinAPI.SendMessage(h_monitor, wm, wPar, 0);
        }

        /// <summary>
        /// The string is copied to unmanaged ANSI memory that lives only for the SendMessage call.
        /// The monitor must copy the text while handling the message, because it is freed right
        /// after.
        /// </summary>
        void send_monitor_msg(int wm, string wPar)
        {
            if (DshWpInfo.get_monitor_state() == -1)
                return;
            IntPtr str = Marshal.StringToCoTaskMemAnsi(wPar);
            WinAPI.SendMessage(h_monitor, wm, str, 0);
            Marshal.FreeCoTaskMem(str);
        }
        /// <summary>
        /// Sends the three text fields for one port, each passing the port as lParam, with the same
        /// allocate, send and free pattern. There is no monitor-state test here.
        /// </summary>
        void send_monitor_pt_dock(int port, string pt_txt, string dock_txt, string work_txt)
        {
            IntPtr str = Marshal.StringToCoTaskMemAnsi(pt_txt);
            WinAPI.SendMessage(h_monitor, wm_msg.WM_txtPt, str, port);
            Marshal.FreeCoTaskMem(str);
            str = Marshal.StringToCoTaskMemAnsi(dock_txt);
            WinAPI.SendMessage(h_monitor, wm_msg.WM_txtDock, str, port);
            Marshal.FreeCoTaskMem(str);
            str = Marshal.StringToCoTaskMemAnsi(work_txt);
            WinAPI.SendMessage(h_monitor, wm_msg.WM_txtWork, str, port);
            Marshal.FreeCoTaskMem(str);
        }
        //-------------------------------------------------------------------------------
        //  機能：　状態文章をモニター画面に表示する          
        //  引数：　str 文字列
        //  戻り値：なし
        //-------------------------------------------------------------------------------
        void disp_state(string str)
        {
            // Same guard and ANSI marshalling as the string overload of send_monitor_msg, for the
            // WM_state status line.
            if (DshWpInfo.get_monitor_state() == -1)
                return;
            IntPtr ustr = Marshal.StringToCoTaskMemAnsi(str);
            WinAPI.SendMessage(h_monitor, wm_msg.WM_state, ustr, 0);
            Marshal.FreeCoTaskMem(ustr);
        }

        //-------------------------------------------------------------------------------
        //  機能：　SVを初期化する          
        //  引数：　st: 状態
        //  戻り値：なし
        //-------------------------------------------------------------------------------
        void init_SV_value()
        {
            // Called from the constructor; sets the default carrier ID and status values that
            // set_SV_value later publishes.
            carid = "";
            load_transfer_status        = 2;
            load_carid_status           = 0;
            load_slotmap_status         = 0;
            load_port_association_status= 0;
            load_car_access_status      = 0;
        }

        //-------------------------------------------------------------------------------
        //  機能：　SVを設定する          
        //  引数：　st: 状態
        //  戻り値：なし
        //-------------------------------------------------------------------------------
        void set_SV_value()
        {
            int ei;
            ObdeLia.DshCar car_class = new ObdeLia.DshCar();
            // The carrier statuses are written only when the state is between 3 and 18 inclusive;
            // for example, 3 and 18 write them, while 2 and 19 do not. The SV writes below happen
            // in every case.
            if (state >= 3 && state <= 18)
            {
                car_class.set_id(carid);
                car_class.set_id(carid);
                ei = car_class.set_id_status(load_carid_status);
                OutLog("      SetCarIdStatus ei=" + ei.ToString());
                ei = car_class.set_map_status(load_slotmap_status);
                OutLog("      SetCarMapStatus ei=" + ei.ToString());
                ei = car_class.set_acc_status(load_car_access_status);
                OutLog("      SetCarAccessStatus ei=" + ei.ToString());
            }
            // Each SV is selected with set_id and then given its value, so the pairs must stay in
            // this order.
            ObdeLia.DshSV sv = new ObdeLia.DshSV();
            
            sv.set_id(ObdeLia.DshSVID.CARRIERID);
            sv.set_value(carid);
            
            sv.set_id(ObdeLia.DshSVID.TRANSFERSTATUS);
            sv.set_value(load_transfer_status);
            
            sv.set_id(ObdeLia.DshSVID.CARIDSTATUS);
            sv.set_value(load_carid_status);     

            sv.set_id(ObdeLia.DshSVID.SLOTMAPSTATUS);
            sv.set_value(load_slotmap_status);
            
            sv.set_id(ObdeLia.DshSVID.PORTASSOCIATION);
            sv.set_value(load_port_association_status);

            sv.set_id(ObdeLia.DshSVID.CARACCESSINGSTATUS);
            sv.set_value(load_car_access_status);

            car_class.Dispose();
            sv.Dispose();
        }

        //-------------------------------------------------------------------------------
        //  機能：　HOST-EQﾞのjob情報を作る          
        //  引数：　job_index
        //  戻り値：なし
        //-------------------------------------------------------------------------------
        int setup_job_info(int job_index)
        {
            // Runs once through a loop that is used only as a break target. It stops at the first
            // job field job_list does not have, sets abort_flag and returns it. A return of 0
            // means every field was found. The same 128-byte buffer receives each string in turn.
            int ei;
            IntPtr val_ptr = Marshal.AllocCoTaskMem(128);
            while (true)        // 無限ループ
            {

                DshWpInfo.set_port(port);
                DshWpInfo.set_carid(carid);

                // The carrier object is built before the recipe ID is checked, so it is set up
                // even for a job that then fails.
                setup_car_class(job_index, carid);

                ei = job_list.JOB_get_rcpid(job_index, val_ptr);
                if (ei < 0)
                {
                    OutLog(" !!!! rcpがjob_listに登録されておりません。");
                    // A missing recipe ID stops the setup and sets abort_flag, as for the other
                    // fields.
                    abort_flag = 1;
                    break;
                }
                // Copies the string out of the shared buffer before the next JOB_get_ call
                // overwrites it.
                DshWpInfo.v_rcpid = Marshal.PtrToStringAnsi(val_ptr);
                DshWpInfo.set_rcpid(DshWpInfo.v_rcpid);
                setup_rcp_class(job_index, DshWpInfo.v_rcpid);

                ei = job_list.JOB_get_prjid(job_index, val_ptr);
                if (ei < 0)
                {
                    OutLog(" !!!! prjがjob_listに登録されておりません。");
                    abort_flag = 1;
                    break;
                }
                DshWpInfo.v_prjid = Marshal.PtrToStringAnsi(val_ptr);
                DshWpInfo.set_prjid(DshWpInfo.v_prjid);

                ei = job_list.JOB_get_cjid(job_index, val_ptr);
                if (ei < 0)
                {
                    OutLog(" !!!! cjがjob_listに登録されておりません。");
                    abort_flag = 1;
                    break;
                }
                DshWpInfo.v_cjid = Marshal.PtrToStringAnsi(val_ptr);
                DshWpInfo.set_cjid(DshWpInfo.v_cjid);

                ei = job_list.JOB_get_usage(job_index, val_ptr);
                if (ei < 0)
                {
                    OutLog(" !!!! usage がob_listに登録されておりません。");
                    abort_flag = 1;
                    break;
                }
                DshWpInfo.v_usage = Marshal.PtrToStringAnsi(val_ptr);
                DshWpInfo.set_usage(DshWpInfo.v_usage);

                ei = job_list.JOB_get_location(job_index, val_ptr);
                if (ei < 0)
                {
                    OutLog(" !!!! usage がob_listに登録されておりません。");
                    abort_flag = 1;
                    break;
                }
                DshWpInfo.v_location = Marshal.PtrToStringAnsi(val_ptr);
                DshWpInfo.set_location(DshWpInfo.v_location);

                // Reached only when every field was found, leaving abort_flag unchanged.
                break;
            }
            return abort_flag;
        }

        //-------------------------------------------------------------------------------
        //  機能：　recipeクラスを作る
        //  引数：　job_index
        //  戻り値：なし
        //-------------------------------------------------------------------------------
        public void setup_rcp_class(int job_index, string rcpid)
        {
            // Builds the recipe object from the job's body and name/value parameters and then
            // displays it. A parameter count of 0 gives a recipe with a body and no attributes.
            // The two 256-byte buffers are reused for each parameter.
            ObdeLia.DshRecipe rcp_class = new ObdeLia.DshRecipe(eqid, rcpid);
            
            IntPtr name_ptr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(256);
            IntPtr val_ptr  = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(256);

            job_list.JOB_get_rcpbody(job_index, name_ptr);
            rcp_class.rcpbody = Marshal.PtrToStringAnsi(name_ptr);

            int para_count = job_list.JOB_get_rcp_para_count(job_index);
            for (int i = 0; i < para_count; i++)
            {
                job_list.JOB_get_rcp_para(job_index, i, name_ptr, val_ptr);
                rcp_class.add_attr(Marshal.PtrToStringAnsi(name_ptr), Marshal.PtrToStringAnsi(val_ptr));
            }
            rcp_class.@set();
            Marshal.FreeCoTaskMem(name_ptr);
            Marshal.FreeCoTaskMem(val_ptr);

            disp_rcp_info.disp_DshRecipe(ref rcp_class);

        }

        //-------------------------------------------------------------------------------
        //  機能：　cassetteクラスを作る
        //  引数：　job_index
        //  戻り値：なし
        //-------------------------------------------------------------------------------
        public void setup_car_class(int job_index, string carid)
        {
            // Always adds 25 slots from the job. After location and usage are read, loc_ptr and
            // usg_ptr are reused for each slot's mid and substrate text, which works because each
            // string is copied out before the next call.
            ObdeLia.DshCar car_class = new ObdeLia.DshCar(eqid, carid);
            
            IntPtr loc_ptr = Marshal.AllocCoTaskMem(256);
            IntPtr usg_ptr = Marshal.AllocCoTaskMem(256);
            IntPtr smp_ptr = Marshal.AllocCoTaskMem(256);

            job_list.JOB_get_location(job_index, loc_ptr);
            car_class.location = Marshal.PtrToStringAnsi(loc_ptr);
            job_list.JOB_get_usage(job_index, usg_ptr);
            car_class.usage = Marshal.PtrToStringAnsi(usg_ptr);

            int slot = 0;
            for (int i = 0; i < 25; i++)
            {
                // slot is passed by ref and receives the slot number used for the slot object.
                job_list.JOB_get_slot_info(job_index, i, ref slot, loc_ptr, usg_ptr, smp_ptr);
                string mid   = Marshal.PtrToStringAnsi(loc_ptr);
                string subst = Marshal.PtrToStringAnsi(usg_ptr);
                string map   = Marshal.PtrToStringAnsi(smp_ptr);
                ObdeLia.PrilavelCarSlot slot_class = new ObdeLia.PrilavelCarSlot(slot, subst, mid, map);
                car_class.add(slot_class);
            }
            car_class.@set();
            Marshal.FreeCoTaskMem(loc_ptr);
            Marshal.FreeCoTaskMem(usg_ptr);
            Marshal.FreeCoTaskMem(smp_ptr);
        }

        /// <summary>
        /// Builds a carrier object for each job from 0 up to job_count. The first job without a
        /// carrier ID shows a message box on the calling thread and skips the remaining jobs.
        /// </summary>
        public  void setup_all_carid()
        {
            if (DshWpInfo.job_count <= 0)
                return;
            IntPtr va = Marshal.AllocCoTaskMem(256);
            int ei;
            for (int i = 0; i < DshWpInfo.job_count; i++)
            {
                ei = job_list.JOB_get_carid(i, va);
                if (ei < 0)
                {
                    System.Windows.Forms.MessageBox.Show("  !! Host WP operation - ** Job List, carid setup error **");   
                    break;
                }
                setup_car_class(i, Marshal.PtrToStringAnsi(va));
            }
            Marshal.FreeCoTaskMem(va);
        }

        //-------------------------------------------------------------------------------
        //  機能：　EQにキャリアの状態を送信する                             content
        //  引数：　
        //  戻り値：なし
        //-------------------------------------------------------------------------------
        int send_S3F17_info_content(string carid)
        {
            // Reads the stored carrier and sends it as an S3F17 action carrying content map,
            // usage, location and slot map parameters. It returns -1 on a lookup failure or a
            // nonzero CAACK, or the send error code.
            ObdeLia.DshCar car_class = new ObdeLia.DshCar(eqid, carid);
            int ei = car_class.get();
            if (ei < 0)
            {
                car_class = null;
                OutLog("  !! S3F17 car info get error");
                return -1;
            }
            ObdeLia.PrilavelCarAction action_class = new ObdeLia.PrilavelCarAction(eqid, 11, carid, DshWpInfo.v_portid);
            
            action_class.add_para(5, car_class.slot_count);
            int i;
            int index = 0;
            for ( i=0; i < car_class.slot_count; i++)
            {
                // Content map entries go into list[0]. index is then raised three times, so the
                // slot map entries below go into list[3].
                action_class.list[index].content_map.add_info(car_class.slot_list[i].mid, car_class.slot_list[i].substid);
            }
            index++;
            action_class.add_para(10, car_class.usage);
            index++;
            action_class.add_para(6, car_class.location);
            index++;
            action_class.add_para(7, car_class.slot_count);
            for (i = 0; i < car_class.slot_count; i++)
            {
                action_class.list[index].slot_map.add_info(car_class.slot_list[i].id);
            }
            index++;
            ObdeLia.DshCarActionRsp rsp_class = new ObdeLia.DshCarActionRsp();
            ObdeLia.DshS3F17Send s3f17_class = new ObdeLia.DshS3F17Send(eqid, ref action_class);
            ei = s3f17_class.send_wait(ref rsp_class);
            if (ei == 0)
            {
                if (rsp_class.caack != 0)
                {
                    OutLog("!! S3F17 response error caack=" + rsp_class.caack.ToString());
                    ei = -1;
                }
                rsp_class.Dispose();
            }
            else
                OutLog("  !! S3F17 cmd_index = 0 send error");
            action_class.Dispose();
            s3f17_class.Dispose();
            return ei;
        }

        //-------------------------------------------------------------------------------
        //  機能：　EQにキャリアの状態を送信する                            proceed
        //  引数：　
        //  戻り値：なし
        //-------------------------------------------------------------------------------
        int send_S3F17_info_proceed()
        {
            // Sends the same kind of carrier action without parameters. The port comes from
            // this.port instead of DshWpInfo.v_portid, and the return codes match
            // send_S3F17_info_content.
            ObdeLia.DshCar car_class = new ObdeLia.DshCar(eqid, carid);
            int ei = car_class.get();
            if (ei < 0)
            {
                car_class = null;
                OutLog("  !! S3F17 car info get error");
                return -1;
            }
            ObdeLia.PrilavelCarAction action_class = new ObdeLia.PrilavelCarAction(eqid, 11, carid, port);
            ObdeLia.DshS3F17Send s3f17_class;
            ObdeLia.DshCarActionRsp rsp_class;
            
            s3f17_class = new ObdeLia.DshS3F17Send(eqid, ref action_class);
            rsp_class = new ObdeLia.DshCarActionRsp();
            s3f17_class = new ObdeLia.DshS3F17Send(eqid, ref action_class);
            ei = s3f17_class.send_wait(ref rsp_class);
            if (ei == 0)
            {
                if (rsp_class.caack != 0)
                {
                    OutLog("!! S3F17 response error caack=" + rsp_class.caack.ToString());
                    ei = -1;
                }
                rsp_class.Dispose();
            }
            else
                OutLog("  !! S3F17 cmd_index = 0 send error");
            action_class.Dispose();
            s3f17_class.Dispose();
            return ei;
        }

        /// <summary>
        /// Adds a newline to each entry before handing it to the main form's log.
        /// </summary>
        void OutLog(string str)
        {
            formMain.fm.OutLog( str + "\n");
        }
    }
}
