/*
 * Runs the unload sequence for one load port on a worker thread, in one of two modes chosen by
 * formMain.get_side() at start. In EQ mode the thread moves itself from dock arrival through door
 * close and removal, sending S6F11 events at each step and writing status variables through DshSV.
 * In HOST mode it only reacts to MSG_UNLOAD_STEP in whichever state DshWpInfo reports. Both loops
 * block on trigEvent, take one message from msg_queue through wp_func.wait_msg, and re-read the
 * state from DshWpInfo before the switch. stop_unload and error_abort end a loop by setting
 * abort_flag and then signalling trigEvent.
 */
using System;
using System.Runtime.InteropServices;

namespace PrinoRix
{
    /// <summary>
    /// Drives one load port through the unload sequence on a worker thread. The current state lives
    /// in PrilavelWpInfo, and each loop pass re-reads it from there, so set_state must be used for
    /// any transition meant to survive the next pass.
    /// </summary>
    public class WpUnload
    {
        /// <summary>
        /// The state numbers are shared through PrilavelWpInfo, so they must match the values the
        /// other side uses.
        /// </summary>
        const int ST_CLOSE_DOOR = 17;           /* 閉扉完了結果受信待ち */
        const int ST_LOAD = 18;                 /* 搬出中状態 */
        const int ST_WAIT_UNLOAD_COMP = 19;     /* 搬出完了結果受信待ち */
        /// <summary>
        /// start_unload enters this state, and every completed cycle in either mode returns to it.
        /// </summary>
        const int ST_WAIT_LOAD = 102;           /* 搬出ポート解錠待ち */
        const int SBST_NONE = 0;                /* サブステートなし */
        /// <summary>
        /// Either thread treats a message with this code like stop_unload and leaves its loop.
        /// </summary>
        const int MSG_QUIT = 65534;             /* 終了メッセージ */
        const int MSG_PR_DOCK = 32770;          /* ForkがLP上に到着 */
        /// <summary>
        /// Only the HOST loop tests for this code, in its door, load and completion states. The EQ
        /// loop never checks it.
        /// </summary>
        const int MSG_UNLOAD_STEP = 1547;       /* HOSTモードのステート進行メッセージ */
        const int WM_MONITOR_FORK_LAMP = 3001;  /* Monitorのポートランプ表示 */
        /// <summary>
        /// Status variable IDs. Each write below calls set_id and then set_value with the value for
        /// that ID.
        /// </summary>
        const uint SV_PORT_STATUS = 8206;
        const uint SV_CST_TRANSFER_STATE = 8199;

        private formMain fm;
        /// <summary>
        /// This field is static, so all instances share one handle. It is refreshed from fm.Handle
        /// in the constructor and again in start_unload.
        /// </summary>
        private static IntPtr h_main;
        private int port;
        private string carid;
        private ObdeLia.DshSV sv_class;
        private ObdeLia.DshCar car_class;
        private DshWpInfo wp_info;
        /// <summary>
        /// Auto-reset, so each Set releases a single WaitOne. The EQ thread replaces this object
        /// with a new event when it exits, so a reference kept from before then points to a closed
        /// event.
        /// </summary>
        public System.Threading.AutoResetEvent trigEvent;
        public static IntPtr h_monitor;
        private System.Threading.Thread thread;
        /// <summary>
        /// wait_msg reads this queue after each trigger. The 16 is the capacity passed to DshList.
        /// </summary>
        public DshList msg_queue;
        /// <summary>
        /// Holds the last message wait_msg returned. On a retry pass wait_msg is not called, so the
        /// previous message's code is still here.
        /// </summary>
        public DshWpInfo.DSH_WP_MSG qmsg;
        private int load_port_association_status;
        /// <summary>
        /// Static, so it is shared by every instance. Either thread sets it to 1 on entry and to 0
        /// when it leaves.
        /// </summary>
        public static int active_flag;

        public int eqid = 0;                    /* EQ1〜のパーツ番号格納用変数、0:デフォルト */
        public int state = 0;                   /* ステート番号格納用変数 */
        public int sub_state = 0;               /* サブステート番号格納用変数 */
 
        public bool trig_flag = false;          /* トリガーフラグ */
        /// <summary>
        /// Passed by ref to wp_func.wait_msg, so that call can also set it and end the loop.
        /// </summary>
        public int abort_flag = 0;              /* 強制終了フラグ、0:実行継続中、1:強制終了 */
        public int stop_flag = 0;               /* 停止フラグ 1なら強制終了 */
        /// <summary>
        /// Sets the idle state before anything else, so DshWpInfo holds it before any thread
        /// starts. Registers this instance as DshWpInfo.wp_unload. port stays 1 until set_port or a
        /// dock message replaces it.
        /// </summary>
        public WpUnload()
        {
            set_state(DshWpInfo.SOPE_IDLE);
            fm = formMain.fm; /* formMainのインスタンスを取得して設定する。 */
            h_main = fm.Handle;    /* formMainWindowのハンドルをスクリーンレジスタに保存 */
            trigEvent = new System.Threading.AutoResetEvent(false);
            msg_queue = new DshList(16);
            wp_info = new DshWpInfo();
            qmsg = new DshWpInfo.DSH_WP_MSG();
            DshWpInfo.wp_unload = this;    //PrilavelWpInfo から本インスタンスを参照する。
            port = 1;
        }
        public void set_port(int ptn)
        {
            port = ptn;
        }
        public void set_carid(string carid)
        {
            this.carid = carid;
        }
        /// <summary>
        /// Writes the state here and into DshWpInfo. Both loops read the state back from DshWpInfo
        /// on every pass, so assigning state alone lasts only until the next pass.
        /// </summary>
        void set_state(int st)
        {
            state = st;
            DshWpInfo.set_unload_state(st);
        }
        /// <summary>
        /// Captures eqid and the window handles before the thread starts, so the thread uses the
        /// monitor handle current at this call. The mode is chosen once here and does not change
        /// while the thread runs.
        /// </summary>
        public void start_unload()
        {
            eqid = DshWpInfo.eqid;
            h_main = fm.Handle;
            h_monitor = DshWpInfo.get_monitor_handle();
            set_state(ST_WAIT_LOAD);  /* 搬出完了まで待機ステートに遷移 */
            // Cleared so that a loop stopped earlier by stop_unload or error_abort can run again.
            abort_flag = 0;
            if (fm.get_side() == 0)    /* HOSTモード */
            {
                thread = new System.Threading.Thread(HOST_unload_thread);
            }
            else    /* EQモード */
            {
                thread = new System.Threading.Thread(EQ_unload_thread);
            }
            thread.Start();
        }
        public void stop_unload()
        {
            // The flag is set before the signal. The woken EQ thread checks it right after
            // WaitOne, and the HOST thread sees it after wait_msg.
            abort_flag = 1;
            trigEvent.Set();
        }
        /// <summary>
        /// Logs the error, then stops the loop the same way stop_unload does. Each caller breaks
        /// out of the switch right after, so the while test ends the loop.
        /// </summary>
        void error_abort(string err_str)
        {
            OutLog(err_str);
            abort_flag = 1;
            trigEvent.Set();
        }
        void EQ_unload_thread()
        {
            active_flag = 1;
            int err_code;
            // Assigned directly rather than through set_state. The read from DshWpInfo before the
            // switch replaces this value anyway.
            state = ST_WAIT_LOAD;
            sub_state = SBST_NONE;
            // When 1, the next pass sleeps instead of waiting for a trigger and a message. This
            // lets one state run straight into the next.
            int retry_flag = 0;
            
            // Created for each thread run. Every SV write in this loop goes through sv_class.
            sv_class = new ObdeLia.DshSV();
            car_class = new ObdeLia.DshCar();
            while (abort_flag == 0 )
            {
                if (retry_flag == 0 )
                {
                    trigEvent.WaitOne();    /* イベント発生を待つ */
                    if (abort_flag != 0) break;//待ち中にForm上で停止された場合
                    err_code = wp_func.wait_msg(ref abort_flag, ref msg_queue, ref qmsg);
                    if (qmsg.code == MSG_QUIT) abort_flag = 1;
                    if (abort_flag != 0) break;
                }
                else
                {
                    System.Threading.Thread.Sleep(100); //リトライ時はMSGリストは見ないので、負荷低減の意味で間隔を開ける。
                }
                /* リトライフラグクリア。リトライが必要なステートでは途中でこのフラグをセットすること。*/
                retry_flag = 0;

                // DshWpInfo is the source of truth. A state change made elsewhere through
                // DshWpInfo takes effect on the next pass.
                state = DshWpInfo.get_unload_state();
                int port_status;
                switch (state)
                {
                    case ST_WAIT_LOAD:  /* 搬出ポート解錠待ち */
                        // Any other message in this state is taken from the queue and ignored. The
                        // thread then waits for the next trigger.
                        if (qmsg.code == MSG_PR_DOCK)//ForkがLP上に到着
                        {
                            // port is taken from v_portid here, then overwritten a few lines later
                            // by get_port.
                            port = DshWpInfo.v_portid;

                           
                            /* OHTがポートに到着したのでResultをプリアサインされていたキャリアに合わせる */
                            WinAPI.SendMessage(h_main, wp_msg.WM_WP_SETPREASS_ANKER2, 1, 0);

                            carid = DshWpInfo.get_carid();
                            port = DshWpInfo.get_port();
                            //MonitorにキャリアIDを送って表示させる
                            send_monitor_pt_dock("", carid, "");
                            // With retry_flag set, the door-close case runs on the next pass after
                            // a 100 ms sleep, without a new message. The same chaining carries it
                            // on into ST_LOAD.
                            set_state(ST_CLOSE_DOOR);
                            disp_state(" FOUPｸﾛｰｽﾞ完了, 搬出待ち");
                            retry_flag = 1;
                        }
                        break;
                    // Sends CloseFoup, CarComplete and ReadyToUnload in that order, waiting for
                    // each reply. The first failure aborts the run and skips the later sends, the
                    // SV write and the move to ST_LOAD.
                    case ST_CLOSE_DOOR: /* 閉扉完了結果受信待ち */
                        /* Monitorに閉扉完了を通知する（Monitor上のインジケータを点灯）*/
                        send_monitor_msg(wp_msg.WM_WP_CLOSE_COMP, 0);
                        /* 終了報告 L5.S6F11_PUSH */
                        err_code = send_s6f11_wait(wp_msg.CE_CloseFoup);
                        if (err_code != 0)   /* 通信エラー発生 */
                        {
                            error_abort("S6F11 send error CEID = CE_CloseFoup");
                            break;
                        }
                        /* キャリア完了 L6.S6F11_PUSH */
                        err_code = send_s6f11_wait(wp_msg.CE_CarComplete);
                        if (err_code != 0)   /* 通信エラー発生 */
                        {
                            error_abort("S6F11 send error CEID = CE_CarComplete");
                            break;
                        }
                        //ここでTransfer　Stateを更新する。
                        err_code = send_s6f11_wait(wp_msg.CE_ReadyToUnload);
                        if (err_code != 0)   /* 通信エラー発生 */
                        {
                            error_abort("S6F11 send error CEID = CE_ReadyToUnload");
                            break;
                        }
                        //Transfer state 搬出中を　Variable に反映させて、
                        port_status = 3;    //Transfer state 
                        sv_class.set_id(SV_PORT_STATUS);
                        sv_class.set_value(port_status);                           //3:TransferOutが必要
                        set_state(ST_LOAD);
                        disp_state(" 搬出開始");
                        retry_flag = 1;
                        break;
                    // The transfer-state SV is written before the first send, so it stays changed
                    // even if LoadTransferBlocked, MaterialRemoved or LoadNotAssociated fails
                    // afterwards.
                    case ST_LOAD:   /* 搬出中状態 */
                        /* Monitorに搬出開始を通知する（Monitor上のCLOSEドアを表示に変更）*/
                        send_monitor_msg(wp_msg.WM_WP_UNLOAD_START, 0);
                        //MonitorからキャリアIDを削除する
                        send_monitor_pt_dock(carid, "", "");
                        /* Transfer state を更新 */
                        port_status = 1;
                        sv_class.set_id(SV_CST_TRANSFER_STATE); //Transfer state SV 
                        sv_class.set_value(port_status);                           //1:TransferReadyに変更
                        err_code = send_s6f11_wait(wp_msg.CE_LoadTransferBlocked);
                        if (err_code != 0)   /* 通信エラー発生 */
                        {
                            error_abort("S6F11 send error CEID = CE_LoadTransferBlocked");
                            break;
                        }
                         //搬出を開始させる。
                        err_code = send_s6f11_wait(wp_msg.CE_MaterialRemoved);
                        if (err_code != 0)   /* 通信エラー発生 */
                        {
                            error_abort("S6F11 send error CEID = CE_MaterialRemoved");
                            break;
                        }
                        //load_port_association_status を　Load Port Not Associatedに設定する。
                        load_port_association_status = 0; //:Load Port Not Associated
                        sv_class.set_id(wp_msg.SV_CST_LOAD_PORT_ASSOCIATION_STATE);
                        sv_class.set_value(load_port_association_status);                           //:Load Port Not Associated
                        err_code = send_s6f11_wait(wp_msg.CE_LoadNotAssociated);
                        if (err_code != 0)   /* 通信エラー発生 */
                        {
                            error_abort("S6F11 send error CEID = CE_LoadNotAssociated");
                            break;
                        }
                        // Turns the port lamp off with wParam 0, then clears all three monitor
                        // fields by sending empty strings.
                        WinAPI.SendMessage(h_monitor, WM_MONITOR_FORK_LAMP, 0, port);
                        send_monitor_pt_dock("", "", "");
                        // Besides showing the time, this also increments the unload count.
                        disp_cycle_time();
                        disp_state(" 搬出完了, Ready to load");
                        // The state goes back to ST_WAIT_LOAD before the reservation check, so
                        // DshWpInfo holds the waiting state whichever branch runs next.
                        set_state(ST_WAIT_LOAD);
                        //重なり判定を下げ、Foup持ち込みを受け付け可能にしておく
                        WinAPI.SendMessage(h_main, wp_msg.WM_WP_SETPREASS_ANKER2, 0, 0);

                        // When the result is 0, MSG_ALL_END is posted and this thread keeps
                        // looping, waiting for the next dock. Otherwise the handler is told and
                        // abort_flag ends this thread.
                        if (DshWpInfo.get_end_reservation() == 0)
                        {/* 搬出完了：搬入予約でないなら */
                            DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, wp_msg.MSG_ALL_END, 0, 0, IntPtr.Zero, IntPtr.Zero);  //ステートを終了へ
                        }
                        else
                        {/* 搬出完了：搬入予約なら */
                            WinAPI.SendMessage(h_main, wp_msg.WM_WP_POD_PRESENCE, 0, 0);    //ハンドラーに取出終了を教えて次のキャリアに備えて搬入待ちに移行
                            abort_flag = 1;
                        }
                        break;
                }
            }

            // A new event is created before the old one is closed. The thread started by the next
            // start_unload therefore waits on an open event.
            System.Threading.AutoResetEvent old_event = trigEvent;
            trigEvent = new System.Threading.AutoResetEvent(false);       /* トリガー用変数再生成 */
            old_event.Close();      /* トリガー用変数終了処理 */
            active_flag = 0;
        }

        /// <summary>
        /// Apart from returning to ST_WAIT_LOAD on completion, this loop never changes the state
        /// itself. Each case acts only on the message it expects, in whatever state DshWpInfo
        /// returns. The door, load and completion transitions must therefore be written to
        /// DshWpInfo by other code.
        /// </summary>
        void HOST_unload_thread()
        {
            WP_MSG.setup_unload_ce_wp_tab();//CEIDに対するMSGIDのリストを再設定する。
            active_flag = 1;
            int err_code;
            state = ST_WAIT_LOAD;
            sub_state = SBST_NONE;
            // Never set to 1 in this loop, so every pass waits for a trigger and a message.
            int retry_flag = 0;

            sv_class = new ObdeLia.DshSV();
            car_class = new ObdeLia.DshCar();
            while (abort_flag == 0)
            {
                if (retry_flag == 0)
                {
                    // Unlike the EQ loop, abort_flag is not tested between the wait and wait_msg.
                    // It is tested after wait_msg returns.
                    trigEvent.WaitOne();    /* イベント発生を待つ */
                    err_code = wp_func.wait_msg(ref abort_flag, ref msg_queue, ref qmsg);
                    if (qmsg.code == MSG_QUIT) abort_flag = 1;
                    if (abort_flag != 0) break;
                }
                else
                {
                    System.Threading.Thread.Sleep(100);//リトライ時はMSGリストは見ないので、負荷低減の意味で間隔を開ける。
                }
                /* リトライフラグクリア。リトライが必要なステートでは途中でこのフラグをセットすること。*/
                retry_flag = 0;

                state = DshWpInfo.get_unload_state();
                int port_status;

                switch (state)
                {
                    case ST_WAIT_LOAD:  /* 搬出ポート解錠待ち */
                        if (qmsg.code == MSG_PR_DOCK)
                        {
                            /* OHTがポートに到着したのでResultをプリアサインされていたキャリアに合わせる */
                            WinAPI.SendMessage(h_main, wp_msg.WM_WP_SETPREASS_ANKER2, 1, 0);
                            carid = DshWpInfo.get_carid();
                            port = DshWpInfo.get_port();
                            send_monitor_pt_dock("", carid, "");
                            // The completion case later sends 0 for the same port to turn the lamp
                            // off.
                            WinAPI.SendMessage(h_monitor, WM_MONITOR_FORK_LAMP, 2, port);//2:eqが搬入作業中
                        }
                        break;
                    case ST_CLOSE_DOOR: /* 閉扉完了結果受信待ち */
                        // Unlike EQ mode, no S6F11 event is sent here. Only the monitor display
                        // and the port-status SV are updated.
                        if (qmsg.code == MSG_UNLOAD_STEP)
                        {
                            disp_state(" FOUPｸﾛｰｽﾞ完了, 搬出待ち");
                            /* Monitorに閉扉完了を通知する（Monitor上のインジケータを点灯）*/
                            send_monitor_msg(wp_msg.WM_WP_CLOSE_COMP, 0);

                            //ここでTransfer　Stateを更新する。
                            port_status = 3;    //Transfer state 
                            sv_class.set_id(SV_PORT_STATUS);
                            sv_class.set_value(port_status);                           //3:TransferOutが必要
                        }
                        break;
                    case ST_LOAD:   /* 搬出中状態 */
                        if (qmsg.code == MSG_UNLOAD_STEP)
                        {
                            disp_state(" 搬出開始");
                            /* Monitorに搬出開始を通知する（Monitor上のCLOSEドアを表示に変更）*/
                            send_monitor_msg(wp_msg.WM_WP_UNLOAD_START, 0);
                            //MonitorからキャリアIDを削除する
                            send_monitor_pt_dock(carid, "", "");
                            /* Transfer state を更新 */
                            port_status = 1;
                            sv_class.set_id(SV_CST_TRANSFER_STATE); //Transfer state SV 
                            sv_class.set_value(port_status);                           //1:TransferReadyに変更
                        }
                        break;
                    case ST_WAIT_UNLOAD_COMP:   /* 搬出完了結果受信待ち */
                        if (qmsg.code == MSG_UNLOAD_STEP)
                        {
                            //load_port_association_status を　Load Port Not Associatedに設定する。
                            load_port_association_status = 0; //:Load Port Not Associated
                            sv_class.set_id(wp_msg.SV_CST_LOAD_PORT_ASSOCIATION_STATE);
                            sv_class.set_value(load_port_association_status);                           //:Load Port Not Associated

                            //Monitorの対象ポートのランプを消す
                            WinAPI.SendMessage(h_monitor, WM_MONITOR_FORK_LAMP, 0, port);
                            //PortとDockの表示内容を消す。
                            send_monitor_pt_dock("", "", "");
                            //タイムチャート計測の終了と結果の表示とchartに対する転送
                            disp_cycle_time();
                            disp_state(" 搬出完了, Ready to load");
                            set_state(ST_WAIT_LOAD);
                            // Posted after set_state, so DshWpInfo already holds ST_WAIT_LOAD.
                            // There is no end-reservation check in this mode, and the thread keeps
                            // looping.
                            DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, wp_msg.MSG_ALL_END, 0, 0, IntPtr.Zero, IntPtr.Zero);  //ステートを終了へ

                            //重なり判定を下げ、Foup持ち込みを受け付け可能にしておく
                            WinAPI.SendMessage(h_main, wp_msg.WM_WP_SETPREASS_ANKER2, 0, 0);

                        }
                        break;
                }
            }

            active_flag = 0;
        }

        /// <summary>
        /// Returns send_wait's code unchanged; the callers treat 0 as success. The DshCE object is
        /// created only to put its name in the log, and it is disposed before returning.
        /// </summary>
        int send_s6f11_wait(uint ceid)   /* 送信＋応答待ち */
        {
            ObdeLia.DshS6F11Send obj_s6f11 = new ObdeLia.DshS6F11Send();
            int err_code = obj_s6f11.send_wait(ceid);
            ObdeLia.DshCE ce = new ObdeLia.DshCE(ceid);
            if (err_code == 0)
            {
                OutLog("  s6f11 ceid=" + ceid.ToString() + "  " + ce.name);
            }
            else
            {
                OutLog("  s6f11 send error ei=" + err_code.ToString() + " ceid=" + ceid.ToString() + "  " + ce.name);
            }
            ce.Dispose();
            return err_code;
        }

        /// <summary>
        /// lParam is always 0, so only messages that carry at most one value fit this helper.
        /// </summary>
        void send_monitor_msg(int wm, int wPar)
        {
            WinAPI.SendMessage(h_monitor, wm, wPar, 0);
        }
        void send_monitor_pt_dock(string pt_txt, string dock_txt, string work_txt)
        {
            // This local port comes from PrilavelWpInfo and hides the field, so the field value is
            // never used for these three messages.
            int port = DshWpInfo.get_port();
            // Each string is copied to unmanaged ANSI memory, sent, and freed right after.
            // SendMessage returns only once the target window has handled the message. For
            // example, ("", carid, "") shows carid only in the next-dock field, while (carid, "",
            // "") puts it in the port field and blanks the other two.
            IntPtr s = Marshal.StringToCoTaskMemAnsi(pt_txt);                                   /* string⇒LPStr変換後文字列バッファに確保 */
            WinAPI.SendMessage(h_monitor, wp_msg.WM_UPDATE_IND_PORT_NO, s, port);           /* portに対応するIndicatorPortNo入力欄にプリアサイン値を書き込む */
            Marshal.FreeCoTaskMem(s);
            s = Marshal.StringToCoTaskMemAnsi(dock_txt);                                   /* string⇒LPStr変換後文字列バッファに確保 */
            WinAPI.SendMessage(h_monitor, wp_msg.WM_UPDATE_NEXT_DOCK_ID, s, port);          /* Monitor上のportに対応するNextDockField入力欄に表示対象のDock番号を書き込む */
            Marshal.FreeCoTaskMem(s);
            s = Marshal.StringToCoTaskMemAnsi(work_txt);                                   /* string⇒LPStr変換後文字列バッファに確保 */
            WinAPI.SendMessage(h_monitor, wp_msg.WM_UPDATE_WORK_ID, s, port);               /* Monitor上のportに対応するWorkFiled入力欄に表示対象のWork番号を書き込む */
            Marshal.FreeCoTaskMem(s);
        }
        void disp_state(string str)
        {
            // Returns without sending when get_monitor_state reports -1.
            if (DshWpInfo.get_monitor_state() == -1) return;
            IntPtr s = Marshal.StringToCoTaskMemAnsi(str);                            /* string⇒LPStr変換後文字列バッファに確保 */
            WinAPI.SendMessage(h_monitor, wp_msg.WM_MONITOR_DISP_STATE, s, 0);          /* Monitorの状態文字列エリアに表示更新依頼 */
            Marshal.FreeCoTaskMem(s);
        }
        void disp_cycle_time()
        {
            // Stops performance timer 0 and formats the seconds with ToString plus " sec". The
            // count is incremented first and then read back, so the monitor shows the new value.
            float t = ObdeLia.DshLib.StopPerformanceTimer(0);           //時間計測を停止して、最後に停止した時点での差分時間を得る。
            var s_str = t.ToString() + " sec";                                  //時間は最後に停止した時点での差分を秒に変換し、文字列に変換する。
            IntPtr s = Marshal.StringToCoTaskMemAnsi(s_str);                            /* string⇒LPStr変換後文字列バッファに確保 */
            WinAPI.SendMessage(h_monitor, wp_msg.WM_DISP_CYCLE_TIME_SEC, s, 0);   /* Monitor上の時間を表示するエリアに文字列を送って表示させる。 */
            Marshal.FreeCoTaskMem(s);
            DshWpInfo.bump_wp_count();//正常に終了したら搬出カウントを1つ上げる。
            WinAPI.SendMessage(h_monitor, wp_msg.WM_DISP_EM_UNLOAD_COUNT, DshWpInfo.get_wp_count(), 0);   /* Monitorの搬出回数表示用 */
        }

        void OutLog(string str)  /* ログファイル出力 */
        {
            // Appends a newline to each entry before passing it to formMain.OutLog.
            formMain.fm.OutLog(str + "\n");    
        }

        public static bool activated = false;
    }
}
