''' <summary>
''' Runs the unload sequence of a wafer process on a background thread, as a state machine whose
''' current state is kept in DshWpInfo so other code can read and change it. start_unload picks the
''' host-side or equipment-side loop from formMain's side, and each loop sleeps on trigEvent until a
''' message can be read from msg_queue, then acts on the current state: 102 waits for an unload
''' request, and 17, 18 and, on the host side, 19 drive the steps that follow. The equipment loop
''' sends S6F11 events itself and advances the state, while the host loop only reacts to incoming
''' S6F11 messages. Progress goes to the monitor and main windows through SendMessage, and a
''' finished unload posts a load request through DshWpInfo. Setting abort_flag ends either loop.
''' </summary>
Public Class WpUnload
    '********************************************************************************
    ' WpUnload クラス
    '********************************************************************************
    Private fm As formMain
    ''' <summary>
    ''' Shared by all instances and refreshed from formMain in New and start_unload, so lamp and end
    ''' messages reach the current main window.
    ''' </summary>
    Private Shared h_main As IntPtr 'メインフォームのハンドル
    '
    Public Shared activated As Boolean = False

    'monitor form handle
    Public Shared h_monitor As IntPtr
    '
    Public eqid As Integer = 0
    ''' <summary>
    ''' Starts at 1 from New and is replaced by DshWpInfo.get_port when an unload request arrives.
    ''' </summary>
    Private port As Integer
    Private carid As String
    '
    Private sv_class As ObdeLia.DshSV
    Private car_class As ObdeLia.DshCar
    Private wp_info As DshWpInfo   'waferprocess info object

    'トリガーイベント
    Public trigEvent As System.Threading.AutoResetEvent
    '作業スレッド
    Private thread As System.Threading.Thread
    'Workプロセスのステートマシンの状態
    Public state As Integer = 0  'DSH_WP_LOAD_STATE_XXX
    Public sub_state As Integer      'substate
    Public trig_flag As Boolean = False
    '
    Public abort_flag As Integer = 0

    Public stop_flag As Integer = 0

    ''' <summary>
    ''' Read by wp_func.wait_msg after each trigger, together with abort_flag and qmsg.
    ''' </summary>
    Public msg_queue As DshList
    ''' <summary>
    ''' Holds the last message read; when a step sets com_substate to 1, the next pass reuses it
    ''' without reading a new one.
    ''' </summary>
    Public qmsg As DshWpInfo.DSH_WP_MSG
    '
    Private load_port_association_status As Integer

    '*****************************************************
    ' [Id: SV00] active_flag
    ' Processフローがアクティブでfalseならアイドル中
    '*****************************************************
    Public Shared active_flag As Integer

    ''' <summary>
    ''' Needs formMain.fm to exist, since it reads the main form's handle. It stores itself in
    ''' DshWpInfo.wp_unload and starts in state 0, which neither loop handles until start_unload
    ''' sets 102.
    ''' </summary>
    Public Sub New()
        '
        set_state(0)
        fm = formMain.fm
        h_main = fm.Handle
        ' Created unsignaled, so a loop blocks at WaitOne until something sets it. An
        ' AutoResetEvent releases one waiter and then resets itself.
        trigEvent = New System.Threading.AutoResetEvent(False)
        msg_queue = New DshList(16)
        wp_info = New DshWpInfo
        qmsg = New DshWpInfo.DSH_WP_MSG
        '
        DshWpInfo.wp_unload = Me
        port = 1
    End Sub

    '********************************************************************************
    'Name of port function
    '********************************************************************************
    Public Sub set_port(ByVal ptn As Integer)
        port = ptn
    End Sub

    '********************************************************************************
    'Name of carid function
    '********************************************************************************
    Public Sub set_carid(ByVal carid As String)
        Me.carid = carid
    End Sub

    '********************************************************************************
    'Name of set_state function
    '********************************************************************************
    Private Sub set_state(ByVal st As Integer)
        ' Keeps the field and the shared DshWpInfo copy in step. The loops re-read the shared copy
        ' on every pass, so a state written only to the field would be lost.
        state = st
        DshWpInfo.set_unload_state(st)
    End Sub

    '********************************************************************************
    'Name of start_unload function
    '********************************************************************************
    Public Sub start_unload()
        ' The handles and eqid are refreshed on every start, so a new thread uses the current
        ' monitor window.
        eqid = DshWpInfo.eqid
        h_main = fm.Handle
        h_monitor = DshWpInfo.get_monitor_handle()

        ' 102 is the idle state, in which both loops wait for an unload request.
        set_state(102)

        'main thread execution
        If fm.get_side = 0 Then
            ' Side 0 selects the host loop and any other value selects the equipment loop; each
            ' start creates a new thread.
            thread = New System.Threading.Thread(AddressOf HOST_unload_thread) 'override thread
        Else
            thread = New System.Threading.Thread(AddressOf EQ_unload_thread)  'override thread
        End If
        thread.Start()

    End Sub

    '********************************************************************************
    'Name of stop_unload function
    '********************************************************************************
    Public Sub stop_unload()
        'thread quit
        thread.Abort()
    End Sub

    '********************************************************************************
    'Name of error_abort function
    '********************************************************************************
    Private Sub error_abort(ByVal err_str As String)

        OutLog(err_str)
        ' Called from inside the loops. The set flag fails the Do While test on the next check,
        ' and setting the event keeps a later WaitOne from blocking.
        abort_flag = 1
        trigEvent.Set()
    End Sub


    '********************************************************************************
    'Name of EQ_unload_thread function
    '********************************************************************************
    Private Sub EQ_unload_thread()
        Dim ei As Integer = 0
        Dim com_substate As Integer
        Dim disp_substate As Integer
        Dim unload_state As Integer
        '
        active_flag = 1
        ' Written directly here, but replaced on each pass by the shared state read just before
        ' the Select.
        state = 102
        sub_state = 0
        com_substate = 0

        '
        'テスト用クラス
        sv_class = New ObdeLia.DshSV
        car_class = New ObdeLia.DshCar
        'メインループ
        Do While abort_flag = 0
            '
            If com_substate = 0 Then

                ' Blocks until trigEvent is set, then wait_msg reads the next message into qmsg.
                ' REQ_STOP or a raised abort_flag leaves the loop and clears active_flag.
                trigEvent.WaitOne()
                '
                ei = wp_func.wait_msg(abort_flag, msg_queue, qmsg)
                If qmsg.code = DshWpInfo.REQ_STOP Then
                    abort_flag = 1
                End If
                If abort_flag <> 0 Then
                    Exit Do
                End If
            Else
                ' com_substate 1 means the previous step asked for an immediate follow-up: instead
                ' of waiting, the loop pauses 100 ms and runs the next state with the same qmsg.
                ' For example, REQ_UNLOAD in 102 sets state 17, and 100 ms later case 17 runs
                ' without a new message.
                System.Threading.Thread.Sleep(100)
            End If
            '
            com_substate = 0
            '
            state = DshWpInfo.get_unload_state()

            'システム共通処理
            Select Case state
                Case 102
                    ' Any other message in state 102 is ignored, and the loop waits again.
                    If qmsg.code = DshWpInfo.REQ_UNLOAD Then
                        port = DshWpInfo.v_portid
                        WinAPI.SendMessage(h_main, wm_msg.WM_unload_lamp, 1, 0)
                        carid = DshWpInfo.get_carid()
                        ' This is the port value used from here on, since it replaces the one
                        ' taken from v_portid.
                        port = DshWpInfo.get_port()

                        ' Shows the carrier id in the dock field and clears the pt and work
                        ' fields.
                        send_monitor_pt_dock("", carid, "")

                        set_state(17)
                        disp_state(" FOUPｸﾛｰｽﾞ完了, 搬出待ち")
                        com_substate = 1
                    End If

                Case 17
                    send_monitor_msg(wm_msg.WM_btnCloseFoup, 0) 'OK
                    ' The three events go out in order, each waiting for its result. The first
                    ' nonzero result logs, sets abort_flag and skips the rest, so the state stays
                    ' 17 and the loop ends.
                    ei = send_s6f11_wait(15828UI)
                    If ei <> 0 Then
                        error_abort("S6F11 send error CEID = CE_CloseFoup")
                    Else
                        ei = send_s6f11_wait(15829UI)
                        If ei <> 0 Then
                            error_abort("S6F11 send error CEID = CE_CarComplete")
                        Else
                            ei = send_s6f11_wait(15856UI)
                            If ei <> 0 Then
                                error_abort("S6F11 send error CEID = CE_ReadyToUnload")
                            Else


                                '機内化要求
                                unload_state = 3
                                sv_class.set_id(8206UI)
                                sv_class.set_value(unload_state)
                                ' Reached only when all three events succeed; com_substate 1 makes
                                ' case 18 run after the 100 ms pause.
                                set_state(18)
                                disp_state(" 搬出開始")                  '# first run
                                com_substate = 1
                            End If
                        End If
                    End If
                    '

                Case 18
                    ' ＥＣとの通信中
                    send_monitor_msg(wm_msg.WM_btnUnload, 0) 'OK
                    ' Moves the carrier id from the dock field to the pt field on the monitor.
                    send_monitor_pt_dock(carid, "", "")
                    disp_substate = 1
                    ' Each status value is set before the event that follows it; 8204 is reset to
                    ' 0 before the last of the three events.
                    sv_class.set_id(8199UI)
                    sv_class.set_value(disp_substate)
                    ei = send_s6f11_wait(15792UI)
                    If ei <> 0 Then
                        error_abort("S6F11 send error CEID = CE_LoadTransferBlocked")
                    Else
                        ei = send_s6f11_wait(15858UI)

                        If ei <> 0 Then
                            error_abort("S6F11 send error CEID = CE_MaterialRemoved")
                        Else
                            '*********
                            load_port_association_status = 0
                            sv_class.set_id(8204UI)
                            sv_class.set_value(load_port_association_status)
                            '*********
                            ei = send_s6f11_wait(15861UI)

                            If ei <> 0 Then
                                error_abort("S6F11 send error CEID = CE_LoadNotAssociated")
                            Else

                                ' Runs only after all three events succeed. It returns the monitor
                                ' to ready, shows the cycle time and goes back to 102.
                                WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 0, port)
                                send_monitor_pt_dock("", "", "")
                                disp_cycle_time()
                                disp_state(" 搬出完了, Ready to load")
                                set_state(102)
                                WinAPI.SendMessage(h_main, wm_msg.WM_unload_lamp, 0, 0)


                                'reservation exist?
                                If DshWpInfo.get_end_reservation() = 0 Then
                                    ' With no end reservation, the load process is asked to load
                                    ' the next carrier, so load and unload alternate. Otherwise
                                    ' the main form is told to end and this loop exits.
                                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_LOAD, 0, 0, System.IntPtr.Zero, System.IntPtr.Zero)
                                Else
                                    WinAPI.SendMessage(h_main, wm_msg.WM_wp_end, 0, 0) 'quit=maual
                                    abort_flag = 1
                                End If
                            End If
                        End If
                    End If

            End Select
        Loop
        '正常終了/ABORT終了

        active_flag = 0

    End Sub
    Private Sub HOST_unload_thread()

        WP_MSG.setup_unload_ce_wp_tab() 'Setup table backup only for HOST Side

        active_flag = 1
        Dim ei As Integer = 0
        Dim native_unload_state As Integer
        Dim disp_substate As Integer

        Dim com_substate As Integer
        ' This loop writes only 102 to the shared state; states 17, 18 and 19 reach it through
        ' DshWpInfo.get_unload_state, changed outside this class.
        state = 102
        sub_state = 0

        com_substate = 0

        'テスト用クラス
        sv_class = New ObdeLia.DshSV
        car_class = New ObdeLia.DshCar
        'メインループ
        Do While abort_flag = 0
            '
            If com_substate = 0 Then
                ' Nothing in this loop sets com_substate to 1, so each pass waits for a new
                ' trigger and message.
                trigEvent.WaitOne()
                '
                ei = wp_func.wait_msg(abort_flag, msg_queue, qmsg)
                If qmsg.code = DshWpInfo.REQ_STOP Then
                    abort_flag = 1
                End If
                If abort_flag <> 0 Then
                    Exit Do
                End If
            Else
                System.Threading.Thread.Sleep(100)
            End If
            '
            com_substate = 0
            '
            state = DshWpInfo.get_unload_state()

            'システム共通処理
            Select Case state
                Case 102
                    ' On an unload request the state stays 102; the monitor shows the carrier and
                    ' gets direction 2 for the port.
                    If qmsg.code = DshWpInfo.REQ_UNLOAD Then
                        WinAPI.SendMessage(h_main, wm_msg.WM_unload_lamp, 1, 0)
                        carid = DshWpInfo.get_carid()
                        port = DshWpInfo.get_port()
                        send_monitor_pt_dock("", carid, "")
                        WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 2, port)
                    End If

                Case 17
                    ' In 17, 18 and 19 only an incoming S6F11 message triggers work; any other
                    ' message goes back to waiting with the state unchanged.
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then
                        Continue Do
                    End If
                    disp_state(" FOUPｸﾛｰｽﾞ完了, 搬出待ち")
                    send_monitor_msg(wm_msg.WM_btnCloseFoup, 0) 'OK
                    '機内化要求
                    native_unload_state = 3
                    sv_class.set_id(8206UI)
                    sv_class.set_value(native_unload_state)

                Case 18
                    ' ＥＣとの通信中

                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then
                        Continue Do
                    End If

                    disp_state(" 搬出開始")
                    send_monitor_msg(wm_msg.WM_btnUnload, 0) 'OK
                    send_monitor_pt_dock(carid, "", "")

                    disp_substate = 1
                    sv_class.set_id(8199UI)
                    sv_class.set_value(disp_substate)

                Case 19

                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then
                        Continue Do
                    End If

                    '*********
                    load_port_association_status = 0
                    sv_class.set_id(8204UI)
                    sv_class.set_value(load_port_association_status)
                    '*********
                    '
                    WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 0, port)
                    ' Clears the three monitor fields after the WM_dir 0 above, then shows the
                    ' cycle time.
                    send_monitor_pt_dock("", "", "")
                    disp_cycle_time()
                    disp_state(" 搬出完了, Ready to load")
                    set_state(102)

                    ' The host loop always posts a load request here; it makes no end reservation
                    ' check.
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_LOAD, 0, 0, System.IntPtr.Zero, System.IntPtr.Zero)
                    WinAPI.SendMessage(h_main, wm_msg.WM_unload_lamp, 0, 0)
            End Select
        Loop
        '正常終了/ABORT終了
        active_flag = 0
    End Sub

    '********************************************************************************
    'Name of send_s6f11_wait function
    '********************************************************************************
    Private Function send_s6f11_wait(ByVal ceid As UInteger) As Integer
        Dim s6f11 As ObdeLia.DshS6F11Send
        Dim ei As Integer
        Dim ce As ObdeLia.DshCE
        '
        s6f11 = New ObdeLia.DshS6F11Send
        ' The result code is returned unchanged, 0 meaning success as the callers treat it. The
        ' DshCE is built only to put the event name in the log and is disposed afterward.
        ei = s6f11.send_wait(ceid)
        ce = New ObdeLia.DshCE(ceid)
        If ei = 0 Then
            OutLog("  s6f11 ceid=" & ceid.ToString & "  " & ce.name)
        Else
            OutLog("  s6f11 send error ei=" & ei.ToString & " ceid=" & ceid.ToString & "  " & ce.name)
        End If
        ce.Dispose()
        send_s6f11_wait = ei
    End Function

    '********************************************************************************
    'Name of send_monitor_msg function
    '********************************************************************************
    Private Sub send_monitor_msg(ByVal wm As Integer, ByVal wPar As Integer)
        ' Sent synchronously to the monitor window, with the value in wParam and 0 in lParam.
        WinAPI.SendMessage(h_monitor, wm, wPar, 0)
    End Sub

    '********************************************************************************
    'Name of send_monitor_pt_dock function
    '********************************************************************************
    Private Sub send_monitor_pt_dock(ByVal pt_txt As String, ByVal dock_txt As String, ByVal work_txt As String)
        Dim str_ptr As IntPtr
        ' This local port hides the field, so the monitor index comes from DshWpInfo.get_port()
        ' and not from the field.
        Dim port As Integer
        '
        port = DshWpInfo.get_port()
        ' Each text is copied to unmanaged ANSI memory and freed right after SendMessage. This
        ' works because SendMessage does not return until the window has handled the message. An
        ' empty string clears that field.
        str_ptr = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(pt_txt)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_txtPt, str_ptr, port)
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(str_ptr)
        str_ptr = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(dock_txt)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_txtDock, str_ptr, port)
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(str_ptr)
        str_ptr = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(work_txt)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_txtWork, str_ptr, port)
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(str_ptr)
    End Sub
    '********************************************************************************
    'Name of disp_state function
    '********************************************************************************
    Private Sub disp_state(ByVal str As String)

        ' A monitor state of -1 skips only this display; the other monitor helpers send
        ' regardless.
        If DshWpInfo.get_monitor_state = -1 Then
            Exit Sub
        End If

        Dim str_ptr As IntPtr
        str_ptr = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(str)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_state, str_ptr, 0)
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(str_ptr)
    End Sub
    '********************************************************************************
    'Name of disp_cycle_time function
    '********************************************************************************
    Private Sub disp_cycle_time()
        Dim cycle_time_str As String
        Dim str_ptr As IntPtr
        ' StopPerformanceTimer(0) gives the elapsed time, shown with a sec suffix. The process
        ' count is bumped here, and each completed unload calls this once.
        cycle_time_str = ObdeLia.DshLib.StopPerformanceTimer(0).ToString & " sec"
        str_ptr = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(cycle_time_str)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_cycle_time, str_ptr, 0)
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(str_ptr)
        DshWpInfo.bump_wp_count()
        WinAPI.SendMessage(h_monitor, wm_msg.WM_wp_count, DshWpInfo.get_wp_count, 0)
    End Sub
    '********************************************************************************
    'Name of OutLog function
    '********************************************************************************
    Private Sub OutLog(ByVal str As String)
        ' Each entry gets a trailing line feed and goes to the main form's log.
        formMain.fm.OutLog(str & vbLf)
    End Sub
End Class
