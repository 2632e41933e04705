' Runs a SECS/GEM load-port sequence as a state machine on a background thread, in one of two
' roles chosen at start. On the equipment side it sends a fixed chain of S6F11 event reports and
' fills status variables. On the host side it reacts to incoming S6F11 messages, reads the carrier
' ID, loads job, recipe and carrier data, and answers with S3F17 carrier actions. Both loops sleep
' on trigEvent, take the next message into qmsg through wp_func.wait_msg, then act on the state
' read back from DshWpInfo. That state is written by set_state here and can also be changed
' outside this class. The constructor must run before start_load, and both loops end once
' abort_flag becomes nonzero.
Imports System.Runtime.InteropServices
Imports ObdeLia

''' <summary>
''' One instance is registered in DshWpInfo.wp_load by the constructor, so other code can queue
''' messages into msg_queue and signal trigEvent for this object's worker thread.
''' </summary>
Public Class WpLoad
    ''' <summary>
    ''' Shared across instances; each load thread sets it to 1 on entry and back to 0 when its loop
    ''' exits.
    ''' </summary>
    Public Shared active_flag As Integer
    Dim fm As formMain
    Shared h_main As IntPtr
    Dim eqid As Integer = 0
    ''' <summary>
    ''' Values later published as status variables by set_SV_value; init_SV_value sets transfer
    ''' status to 2 and the rest to 0.
    ''' </summary>
    Public load_transfer_status As Integer = 0
    Public load_carid_status As Integer = 0
    Public load_slotmap_status As Integer = 0
    Public load_port_association_status As Integer = 0
    Public load_car_access_status As Integer = 0


    Dim port As Integer
    ''' <summary>
    ''' Equipment-side port alternates 1, 2, 1, … on each load request; it starts at 1.
    ''' </summary>
    Dim next_port As Integer
    ''' <summary>
    ''' Cursor for get_next_carid, cycling 0, 1, 2 and back to 0.
    ''' </summary>
    Dim carid_index As Integer
    Dim carid As String
    Dim sv_class As ObdeLia.DshSV
    Dim car_class As ObdeLia.DshCar
    Dim wp_info As DshWpInfo

    ''' <summary>
    ''' Auto-reset, so each Set wakes exactly one WaitOne in the loop and then clears itself.
    ''' </summary>
    Public trigEvent As Threading.AutoResetEvent
    Public Shared h_monitor As IntPtr
    Dim thread As System.Threading.Thread
    ''' <summary>
    ''' Local copy of the load state; set_state keeps it and DshWpInfo in step, but each loop pass
    ''' overwrites it from DshWpInfo.get_load_state.
    ''' </summary>
    Public state As Integer = 0
    ''' <summary>
    ''' Checked at the top of each loop pass, so setting it (directly, via set_abort_flag, or via
    ''' error_abort) ends the thread on the next pass.
    ''' </summary>
    Public abort_flag As Integer = 0

    ''' <summary>
    ''' qmsg is reused for every message, so after a step chained with initial_state = 1, qmsg.code
    ''' still holds the last message received.
    ''' </summary>
    Public msg_queue As DshList
    Public qmsg As DshWpInfo.DSH_WP_MSG

    ''' <summary>
    ''' Used both as the sleep time in milliseconds between chained steps and as the state number
    ''' meaning idle, waiting for a load request.
    ''' </summary>
    Const K_INTERVAL As Integer = 100

    ''' <summary>
    ''' Registers this object with DshWpInfo before any thread exists; start_load later captures the
    ''' equipment ID and window handles at call time.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        set_state(0)
        fm = formMain.fm
        h_main = fm.Handle
        trigEvent = New Threading.AutoResetEvent(False)

        msg_queue = New DshList(16)
        wp_info = New DshWpInfo
        qmsg = New DshWpInfo.DSH_WP_MSG
        DshWpInfo.wp_load = Me
        carid_index = 0
        next_port = 1
        init_SV_value()
    End Sub

    Public Sub set_abort_flag()
        abort_flag = 1
    End Sub


    ''' <summary>
    ''' Returns the next of three fixed carrier IDs and puts into index the position before
    ''' advancing. Example: with carid_index 2, index becomes 2, carid_index wraps to 0 and CARID_03
    ''' is returned.
    ''' </summary>
    Private Function get_next_carid(ByRef index As Integer) As String

        Dim carid As String = ""
        index = carid_index

        Select Case carid_index
            Case 0
                carid_index += 1
                carid = "CARID_01"
            Case 1
                carid_index += 1
                carid = "CARID_02"
            Case 2
                carid_index = 0
                carid = "CARID_03"
        End Select
        Return carid

    End Function


    ''' <summary>
    ''' Writes the state both locally and to DshWpInfo, because each loop pass reads the state back
    ''' from DshWpInfo, not from the field.
    ''' </summary>
    Private Sub set_state(ByVal st As Integer)
        state = st
        DshWpInfo.set_load_state(st)
    End Sub


    ''' <summary>
    ''' Refreshes eqid and both window handles before the thread starts, since the loops use them
    ''' without reloading.
    ''' </summary>
    Public Sub start_load()

        eqid = DshWpInfo.eqid
        h_main = fm.Handle
        h_monitor = DshWpInfo.get_monitor_handle()
        set_state(K_INTERVAL)
        ' A side value of 0 selects the host role, which first runs DshWpInfo.setup_job_info; any
        ' other value selects the equipment role.
        If fm.get_side() = 0 Then
            DshWpInfo.setup_job_info()
            thread = New System.Threading.Thread(AddressOf HOST_load_thread)
        Else
            thread = New System.Threading.Thread(AddressOf EQ_load_thread)
        End If
        thread.Start()

    End Sub


    ''' <summary>
    ''' Requires a prior start_load; before that, thread is Nothing.
    ''' </summary>
    Public Sub stop_load()
        thread.Abort()
    End Sub


    ''' <summary>
    ''' Callers follow this with Continue While, and the While condition then ends the loop because
    ''' abort_flag is now 1.
    ''' </summary>
    Private Sub error_abort(ByVal err_str As String)
        OutLog(err_str)
        abort_flag = 1
        trigEvent.Set()
    End Sub


    ''' <summary>
    ''' Equipment-role loop. States 1, 2, 5 and 6 set initial_state = 1, so the next state runs
    ''' after a 100 ms sleep without waiting for a message. States 3 and 7 leave it 0, so the thread
    ''' waits for the host's S3F17, which states 4 and 8 require. State 8 returns to K_INTERVAL.
    ''' </summary>
    Private Sub EQ_load_thread()

        active_flag = 1
        Dim ret As Integer = 0
        state = K_INTERVAL
        Dim initial_state As Integer = 0
        sv_class = New DshSV
        car_class = New ObdeLia.DshCar
        disp_state("IDLE状態")

        ' Polls every 10 ms until HSMS selection state is 0 and comm_state is 5; no state step
        ' runs before both hold.
        While abort_flag = 0
            Dim hsms_state As Integer
            Dim comm_state As Integer
            ' A fresh equipment object is read and disposed on each poll, so the values are
            ' current on every pass.
            With New ObdeLia.DshEquipment(eqid)
                hsms_state = .HSMS_selection_state
                comm_state = .comm_state
                .Dispose()
            End With
            If hsms_state <> 0 OrElse comm_state <> 5 Then
                Threading.Thread.Sleep(10)
                Continue While
            End If

            ' initial_state is 1 only right after a step that chains straight into the next;
            ' otherwise block until signalled and then dequeue a message.
            If initial_state = 0 Then
                trigEvent.WaitOne()
                ret = wp_func.wait_msg(abort_flag, msg_queue, qmsg)
                If qmsg.code = DshWpInfo.REQ_STOP Then
                    abort_flag = 1
                End If

                If abort_flag <> 0 Then Exit While
            Else
                Threading.Thread.Sleep(K_INTERVAL)
            End If

            ' Reset here so the wait is skipped only once; a step must set initial_state to 1
            ' again to keep chaining.
            initial_state = 0
            state = DshWpInfo.get_load_state()
            Select Case state
                ' Idle state: only a REQ_LOAD message starts a load; other messages are ignored
                ' and the thread waits again.
                Case K_INTERVAL
                    If qmsg.code <> DshWpInfo.REQ_LOAD Then Continue While

                    init_monitor_display()
                    Threading.Thread.Sleep(1000)
                    WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 1, 0)
                    ' Example: next_port 1 gives port 1 and flips next_port to 2, so the next load
                    ' uses port 2.
                    port = next_port
                    If next_port = 1 Then next_port = 2 Else next_port = 1
                    send_monitor_msg(wm_msg.WM_btnResetAll, 0)
                    send_monitor_msg(wm_msg.WM_btnLoad, port)
                    DshWpInfo.set_port(port)
                    sv_class.set_id(8200UI)
                    sv_class.set_value(port)
                    DshWpInfo.v_portid = port

                    ' State advances only if the report is sent and acknowledged (ret 0);
                    ' otherwise error_abort ends the thread and the state stays unchanged.
                    ret = send_s6f11_wait(15600UI)
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_ReadyToLoad")
                        Continue While
                    End If
                    DshLib.StartPerformanceTimer(0)
                    set_state(1)
                    disp_state(" Load 開始, ﾛｰﾄﾞ終了待ち")
                    initial_state = 1

                Case 1
                    sv_class.set_id(8200UI)
                    sv_class.set_value(port)
                    ret = send_s6f11_wait(15792UI)
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_LoadTransferBlocked")
                        Continue While
                    End If
                    set_state(2)
                    disp_state(" Load 終了, CarID照合待ち")
                    initial_state = 1

                Case 2
                    send_monitor_msg(wm_msg.WM_btnLoadEnd, 0)
                    WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 1, port)
                    send_monitor_pt_dock(port, "???", " ", " ")

                    ret = send_s6f11_wait(15793UI)
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_LoadMaterialArrived")
                        Continue While
                    End If
                    set_state(3)
                    disp_state(" CardID照合開始, ﾎｽﾄ S3F17 ContentMap待ち")
                    Threading.Thread.Sleep(K_INTERVAL)
                    initial_state = 1

                ' Assigns the next rotating carrier ID and publishes it to DshWpInfo, the monitor
                ' and the status variable that set_SV_value also writes.
                Case 3
                    Dim ix As Integer = 0
                    carid = get_next_carid(ix)
                    DshWpInfo.set_carid(carid)
                    send_monitor_msg(wm_msg.WM_btnVerifyId, 0)
                    send_monitor_pt_dock(port, carid, "", "")

                    sv_class.set_id(8201UI)
                    sv_class.set_value(carid)
                    send_monitor_msg(wm_msg.WM_carid, ix)

                    ret = send_s6f11_wait(15794UI)
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_LoadWaitingForHost")
                        Continue While
                    End If
                    ' No initial_state = 1 here, so the loop blocks until the host's S3F17 arrives
                    ' for state 4.
                    set_state(4)
                    disp_state("ID照合完了, FOUP ｵｰﾌﾟﾝ待ち")

                Case 4
                    If qmsg.code <> DshWpInfo.REQ_MSG_S3F17 Then Continue While

                    ' Reads location and usage from the carrier record named by carid, for display
                    ' only.
                    car_class = New ObdeLia.DshCar(carid)
                    send_monitor_msg(wm_msg.WM_location, car_class.location)
                    send_monitor_msg(wm_msg.WM_usage, car_class.usage)
                    car_class.Dispose()
                    ' Must be set before set_SV_value, which publishes it; state is 4 here, so
                    ' set_SV_value also writes the carrier's ID, map and access statuses.
                    load_port_association_status = 1
                    set_SV_value()
                    ret = send_s6f11_wait(15795UI)
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_LoadAssociated")
                        Continue While
                    End If
                    set_state(5)
                    initial_state = 1
                ' Sends three event reports in a fixed order; a failure at any one stops the
                ' thread, and the remaining reports are not sent.
                Case 5
                    send_monitor_pt_dock(port, "", carid, "")
                    ret = send_s6f11_wait(15796UI)
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_IdVerifyOK")
                        Continue While
                    End If

                    ret = send_s6f11_wait(15799UI)
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_SubstAtSource")
                        Continue While
                    End If

                    ret = send_s6f11_wait(15800UI)
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_SubstOccupied")
                        Continue While
                    End If

                    set_state(6)
                    initial_state = 1
                Case 6
                    send_monitor_msg(wm_msg.WM_btnOpenFoup, 0)
                    ret = send_s6f11_wait(15797UI)
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_OpenFoup")
                        Continue While
                    End If
                    set_state(7)
                    disp_state(" FOUPｵｰﾌﾟﾝ完了, SlotMap照合待ち")
                    initial_state = 1

                ' Like state 3, this leaves initial_state at 0 so state 8 waits for the host's
                ' S3F17 proceed.
                Case 7
                    send_monitor_msg(wm_msg.WM_btnSlotMap, 0)

                    ret = send_s6f11_wait(15794UI)
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_LoadWaitingForHost")
                        Continue While
                    End If
                    set_state(8)
                    disp_state(" SlotMap照合開始, ﾎｽﾄ S3F17 Proceed待ち")

                Case 8
                    If qmsg.code <> DshWpInfo.REQ_MSG_S3F17 Then Continue While

                    ret = send_s6f11_wait(15798UI)
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_SlotMapVerifyOK")
                        Continue While
                    End If
                    ' Returning to K_INTERVAL makes the next REQ_LOAD start a new cycle on the
                    ' other port.
                    set_state(K_INTERVAL)
                    WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 0, 0)
                    disp_state(" SlotMap照合完了, ﾎｽﾄ Process Program待ち")
            End Select
        End While

        active_flag = 0
    End Sub


    ''' <summary>
    ''' Host-role loop. State 0 accepts REQ_LOAD and chains into K_INTERVAL, which clears the
    ''' monitor and then waits. States 1 to 8 each act only on an S6F11 message. States 1, 2, 5, 6
    ''' and 7 update the display without changing state, so their next state comes from DshWpInfo.
    ''' </summary>
    Private Sub HOST_load_thread()
        ' Prepares DshWpInfo's event table before any message is handled.
        WP_MSG.setup_load_ce_wp_tab()

        active_flag = 1
        Dim ret As Integer = 0
        state = K_INTERVAL
        Dim initial_state As Integer = 0
        sv_class = New ObdeLia.DshSV
        car_class = New ObdeLia.DshCar

        disp_state("IDLE状態")
        While abort_flag = 0
            ' Same wait-or-chain scheme as the equipment loop; only the REQ_LOAD step in state 0
            ' chains.
            If initial_state = 0 Then
                trigEvent.WaitOne()
                ret = wp_func.wait_msg(abort_flag, msg_queue, qmsg)
                If qmsg.code = DshWpInfo.REQ_STOP Then
                    abort_flag = 1
                End If

                If abort_flag <> 0 Then Exit While
            Else
                Threading.Thread.Sleep(K_INTERVAL)
            End If

            initial_state = 0
            state = DshWpInfo.get_load_state()
            Select Case state
                ' A REQ_LOAD moves to K_INTERVAL and chains at once so the monitor display is
                ' cleared without waiting for another message.
                Case 0

                    If qmsg.code <> DshWpInfo.REQ_LOAD Then Continue While
                    set_state(K_INTERVAL)
                    initial_state = 1
                Case K_INTERVAL
                    init_monitor_display()
                Case 1
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then Continue While
                    WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 1, 0)
                    port = DshWpInfo.get_port()
                    send_monitor_msg(wm_msg.WM_btnLoad, port)
                    DshLib.StartPerformanceTimer(0)
                    disp_state(" Load 開始, ﾛｰﾄﾞ終了待ち")
                Case 2
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then Continue While

                    send_monitor_msg(wm_msg.WM_btnLoadEnd, 0)
                    WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 1, port)
                    send_monitor_pt_dock(port, "???", " ", " ")
                    disp_state(" CardID照合開始, ﾎｽﾄ S3F17 ContentMap待ち")

                    Threading.Thread.Sleep(K_INTERVAL)
                ' Reads the carrier ID from the equipment's status variable 8201, the same ID the
                ' equipment role writes there, and then finds the matching job.
                Case 3
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then Continue While
                    Dim sv As New DshSV(eqid, 8201UI)
                    carid = Marshal.PtrToStringAnsi(sv.value)
                    sv.Dispose()
                    DshWpInfo.set_carid(carid)
                    OutLog(" WP SOPE_READ_CARID : carid=" + carid)

                    'ジョブインデックスを取得し job_indexへセットする
                    DshWpInfo.job_index = JOB_src_job_index(carid)
                    OutLog("???? ReadCarid job_index = " + DshWpInfo.job_index.ToString())

                    'job_indexを見てjob_list からパラメータをセット
                    If setup_job_info(DshWpInfo.job_index) <> 0 Then
                        ' A missing recipe, project, control job, usage or location for this job
                        ' stops the thread.
                        abort_flag = 1
                        Continue While
                    End If

                    send_monitor_msg(wm_msg.WM_btnVerifyId, 0)
                    send_monitor_pt_dock(port, carid, "", "")

                    sv_class.set_id(8201UI)
                    sv_class.set_value(carid)

                    send_monitor_msg(wm_msg.WM_carid, DshWpInfo.job_index)
                    Threading.Thread.Sleep(K_INTERVAL)
                    'ヘルプ参照 1-b)
                    ret = send_S3F17_info_content(carid)
                    ' A failed carrier read or a nonzero CAACK both come back as -1 and stop the
                    ' thread; other results continue.
                    If ret < 0 Then
                        abort_flag = 1
                        Continue While
                    End If
                    send_monitor_msg(wm_msg.WM_usage, DshWpInfo.get_usage())
                    send_monitor_msg(wm_msg.WM_location, DshWpInfo.get_location())

                    set_state(4)
                    disp_state("ID照合完了, FOUP ｵｰﾌﾟﾝ待ち")

                Case 4
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then Continue While
                    ' Moves DshWpInfo to state 5 without calling set_state, so the local state
                    ' field is refreshed only on the next pass.
                    DshWpInfo.set_load_state(5)
                Case 5
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then Continue While

                    disp_state("ID照合完了, FOUP ｵｰﾌﾟﾝ待ち")
                    send_monitor_pt_dock(port, "", carid, "")
                Case 6
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then Continue While
                    send_monitor_msg(wm_msg.WM_btnOpenFoup, 0)
                    disp_state(" FOUPｵｰﾌﾟﾝ完了, SlotMap照合待ち")
                Case 7
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then Continue While

                    send_monitor_msg(wm_msg.WM_btnSlotMap, 0)
                    disp_state(" SlotMap照合開始, ﾎｽﾄ S3F17 Proceed待ち")
                    Threading.Thread.Sleep(K_INTERVAL)
                    ' The result is not checked, so the loop continues whether or not the proceed
                    ' action was accepted.
                    ret = send_S3F17_info_proceed()
                Case 8
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then Continue While
                    ' Back to state 0, ready for the next REQ_LOAD, after which a REQ_PROC message
                    ' is queued through DshWpInfo.
                    set_state(0)
                    WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 0, 0)
                    WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 0, port)
                    disp_state(" SlotMap照合完了, ﾎｽﾄ Process Program待ち")
                    WinAPI.SendMessage(h_main, wm_msg.WM_load_lamp, 0, 0)
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_PROC, 0, 0, IntPtr.Zero, IntPtr.Zero)
            End Select
        End While

        active_flag = 0
    End Sub


    ''' <summary>
    ''' Clears carrier index (-1), IDs, usage and location, and resets the port and dock text for
    ''' port 0.
    ''' </summary>
    Private Sub init_monitor_display()
        send_monitor_msg(wm_msg.WM_carid, -1)
        send_monitor_msg(wm_msg.WM_rcpid, "")
        send_monitor_msg(wm_msg.WM_prjid, "")
        send_monitor_msg(wm_msg.WM_cjid, "")
        send_monitor_msg(wm_msg.WM_usage, "")
        send_monitor_msg(wm_msg.WM_location, "")

        send_monitor_msg(wm_msg.WM_btnResetAll, 0)
        send_monitor_msg(wm_msg.WM_btnLoad, 0)

        send_monitor_pt_dock(0, " ", " ", " ")
        WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 1, 0)
    End Sub

    ''' <summary>
    ''' Sends one event report and waits for the result; ret 0 means success, and any other value is
    ''' logged with the event name and returned to the caller.
    ''' </summary>
    Private Function send_s6f11_wait(ByVal ceid As UInteger) As Integer
        Dim S6F11Send As New ObdeLia.DshS6F11Send
        Dim cls As DshCE
        Dim ret As Integer = S6F11Send.send_wait(ceid)

        cls = New DshCE(ceid)
        If ret = 0 Then
            OutLog("  s6f11 ceid=" + ceid.ToString() + "  " + cls.name)
        Else
            OutLog("  s6f11 send error ei=" + ret.ToString() + " ceid=" + ceid.ToString() + "  " + cls.name)
        End If
        cls.Dispose()
        Return ret

    End Function


    Private Sub send_monitor_msg(ByVal wm As Integer, ByVal wPar As Integer)
        ' A monitor state of -1 suppresses all monitor messages sent through this overload.
        If DshWpInfo.get_monitor_state() = -1 Then Exit Sub

        WinAPI.SendMessage(h_monitor, wm, wPar, 0)
    End Sub

    Private Sub send_monitor_msg(ByVal wm As Integer, ByVal wPar As String)
        If DshWpInfo.get_monitor_state() = -1 Then Exit Sub

        Dim ptr As IntPtr
        ' SendMessage returns only after the target window has processed the message, so the ANSI
        ' copy can be freed right after the call.
        ptr = Marshal.StringToCoTaskMemAnsi(wPar)
        WinAPI.SendMessage(h_monitor, wm, ptr, 0)
        Marshal.FreeCoTaskMem(ptr)
    End Sub

    ''' <summary>
    ''' Sends the three texts for one port as separate messages, each with its own ANSI buffer freed
    ''' after delivery; unlike send_monitor_msg it does not consult the monitor state.
    ''' </summary>
    Private Sub send_monitor_pt_dock(ByVal port As Integer, ByVal pt_txt As String, ByVal dock_txt As String, ByVal work_txt As String)
        Dim ptr As IntPtr

        ptr = Marshal.StringToCoTaskMemAnsi(pt_txt)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_txtPt, ptr, port)
        Marshal.FreeCoTaskMem(ptr)

        ptr = Marshal.StringToCoTaskMemAnsi(dock_txt)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_txtDock, ptr, port)
        Marshal.FreeCoTaskMem(ptr)

        ptr = Marshal.StringToCoTaskMemAnsi(work_txt)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_txtWork, ptr, port)
        Marshal.FreeCoTaskMem(ptr)

    End Sub

    ''' <summary>
    ''' Shows a status line on the monitor, skipped when the monitor state is -1.
    ''' </summary>
    Private Sub disp_state(ByVal str As String)
        If DshWpInfo.get_monitor_state() = -1 Then Exit Sub

        Dim ptr As IntPtr
        ptr = Marshal.StringToCoTaskMemAnsi(str)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_state, ptr, 0)
        Marshal.FreeCoTaskMem(ptr)
    End Sub


    ''' <summary>
    ''' Resets the carrier ID and status fields to their starting values before any load.
    ''' </summary>
    Private Sub init_SV_value()
        carid = ""

        load_transfer_status = 2
        load_carid_status = 0
        load_slotmap_status = 0
        load_port_association_status = 0
        load_car_access_status = 0
    End Sub

    ''' <summary>
    ''' Carrier statuses are written only while state is between 3 and 18; the status variables are
    ''' always written. One DshSV object is reused by selecting an ID and then setting its value, so
    ''' each set_id must come before its set_value.
    ''' </summary>
    Private Sub set_SV_value()
        Dim car As New ObdeLia.DshCar
        Dim ret As Integer

        If state >= 3 AndAlso state <= 18 Then
            car.set_id(carid)

            car.set_id(carid)
            ret = car.set_id_status(load_carid_status)
            OutLog("      SetCarIdStatus ei=" + ret.ToString())
            ret = car.set_map_status(load_slotmap_status)
            OutLog("      SetCarMapStatus ei=" + ret.ToString())

            ret = car.set_acc_status(load_car_access_status)
            OutLog("      SetCarAccessStatus ei=" + ret.ToString())
        End If

        Dim sv As New ObdeLia.DshSV
        sv.set_id(8201UI)
        sv.set_value(carid)

        sv.set_id(8199UI)
        sv.set_value(load_transfer_status)

        sv.set_id(8202UI)
        sv.set_value(load_carid_status)

        sv.set_id(8203UI)
        sv.set_value(load_slotmap_status)

        sv.set_id(8204UI)
        sv.set_value(load_port_association_status)

        sv.set_id(8205UI)
        sv.set_value(load_car_access_status)

        car.Dispose()
        sv.Dispose()
    End Sub


    ''' <summary>
    ''' The While True block runs once and exists so that any failed lookup can leave it with Exit
    ''' While. Each step reuses one 128-byte buffer for the returned string.
    ''' </summary>
    Private Function setup_job_info(ByVal job_index As Integer) As Integer

        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(128)
        Dim ret As Integer

        While True
            DshWpInfo.set_port(port)
            DshWpInfo.set_carid(carid)

            ' Carrier and slot data for the job are registered before the job's string values are
            ' read.
            setup_car_class(job_index, carid)

            ret = JOB_get_rcpid(job_index, ptr)
            If ret < 0 Then
                OutLog(" !!!! rcpがjob_listに登録されておりません。")
                abort_flag = 1
                Exit While
            End If
            ' Each value is stored in a DshWpInfo field and also passed to its setter.
            DshWpInfo.v_rcpid = Marshal.PtrToStringAnsi(ptr)
            DshWpInfo.set_rcpid(DshWpInfo.v_rcpid)
            setup_rcp_class(job_index, DshWpInfo.v_rcpid)

            ret = JOB_get_prjid(job_index, ptr)
            If ret < 0 Then
                OutLog(" !!!! prjがjob_listに登録されておりません。")
                abort_flag = 1
                Exit While
            End If
            DshWpInfo.v_prjid = Marshal.PtrToStringAnsi(ptr)
            DshWpInfo.set_prjid(DshWpInfo.v_prjid)

            ret = JOB_get_cjid(job_index, ptr)
            If ret < 0 Then
                OutLog(" !!!! cjがjob_listに登録されておりません。")
                abort_flag = 1
                Exit While
            End If
            DshWpInfo.v_cjid = Marshal.PtrToStringAnsi(ptr)
            DshWpInfo.set_cjid(DshWpInfo.v_cjid)

            ret = JOB_get_usage(job_index, ptr)
            If ret < 0 Then
                OutLog(" !!!! usage がob_listに登録されておりません。")
                abort_flag = 1
                Exit While
            End If
            DshWpInfo.v_usage = Marshal.PtrToStringAnsi(ptr)
            DshWpInfo.set_usage(DshWpInfo.v_usage)

            ret = JOB_get_location(job_index, ptr)
            If ret < 0 Then
                OutLog(" !!!! usage がob_listに登録されておりません。")
                abort_flag = 1
                Exit While
            End If
            DshWpInfo.v_location = Marshal.PtrToStringAnsi(ptr)
            DshWpInfo.set_location(DshWpInfo.v_location)

            Exit While
        End While

        ' Returns abort_flag, so the caller sees nonzero when a rcp, prj, cj, usage or location
        ' lookup failed, or when the flag was already set.
        Return abort_flag

    End Function

    ''' <summary>
    ''' Builds a recipe from the job's body text and its name/value parameter pairs, registers it
    ''' with set(), then displays it. Both 256-byte buffers are reused for every pair.
    ''' </summary>
    Public Sub setup_rcp_class(ByVal job_index As Integer, ByVal rcpid As String)

        Dim rcp As New ObdeLia.DshRecipe(eqid, rcpid)
        Dim ptr_name As IntPtr = Marshal.AllocCoTaskMem(256)
        Dim ptr_value As IntPtr = Marshal.AllocCoTaskMem(256)

        JOB_get_rcpbody(job_index, ptr_name)
        rcp.rcpbody = Marshal.PtrToStringAnsi(ptr_name)

        'parameter
        Dim para_count As Integer = JOB_get_rcp_para_count(job_index)
        ' With a count of 0, the loop body is skipped and the recipe carries only its body.
        For k As Integer = 0 To para_count - 1
            JOB_get_rcp_para(job_index, k, ptr_name, ptr_value)
            rcp.add_attr(Marshal.PtrToStringAnsi(ptr_name), Marshal.PtrToStringAnsi(ptr_value))
        Next

        rcp.set()

        Marshal.FreeCoTaskMem(ptr_name)
        Marshal.FreeCoTaskMem(ptr_value)

        disp_rcp_info.disp_DshRecipe(rcp)
    End Sub

    ''' <summary>
    ''' Fills a carrier record from the job's location, usage and 25 slots (indices 0 to 24), then
    ''' registers it with set().
    ''' </summary>
    Public Sub setup_car_class(ByVal job_index As Integer, ByVal carid As String)

        Dim car As New ObdeLia.DshCar(eqid, carid)
        Dim ptr_name As IntPtr = Marshal.AllocCoTaskMem(256)
        Dim ptr_value As IntPtr = Marshal.AllocCoTaskMem(256)
        Dim ptr_sub As IntPtr = Marshal.AllocCoTaskMem(256)

        JOB_get_location(job_index, ptr_name)
        car.location = Marshal.PtrToStringAnsi(ptr_name)

        JOB_get_usage(job_index, ptr_name)
        car.usage = Marshal.PtrToStringAnsi(ptr_name)

        Dim mid As Integer = 0
        For ix As Integer = 0 To 24

            JOB_get_slot_info(job_index, ix, mid, ptr_name, ptr_value, ptr_sub)
            Dim substid As String = Marshal.PtrToStringAnsi(ptr_name)
            Dim id As String = Marshal.PtrToStringAnsi(ptr_value)
            Dim subst_status As String = Marshal.PtrToStringAnsi(ptr_sub)
            Dim data As New ObdeLia.PrilavelCarSlot(mid, id, substid, subst_status)
            car.add(data)

        Next
        car.set()

        Marshal.FreeCoTaskMem(ptr_name)
        Marshal.FreeCoTaskMem(ptr_value)
        Marshal.FreeCoTaskMem(ptr_sub)

    End Sub

    ''' <summary>
    ''' Registers a carrier for each job index, from 0 to job_count - 1. It stops at the first index
    ''' whose carrier ID cannot be read, and carriers set up before that point stay registered.
    ''' </summary>
    Public Sub setup_all_carid()
        Dim ptr As IntPtr
        Dim ret As Integer
        Dim car_index As Integer

        If DshWpInfo.job_count <= 0 Then Exit Sub

        ptr = Marshal.AllocCoTaskMem(256)
        For car_index = 0 To DshWpInfo.job_count - 1
            ret = JOB_get_carid(car_index, ptr)
            If ret < 0 Then
                MessageBox.Show("  !! Host WP operation - ** Job List, carid setup error **")
                Exit For
            End If
            setup_car_class(car_index, Marshal.PtrToStringAnsi(ptr))
        Next
        Marshal.FreeCoTaskMem(ptr)
    End Sub


    ''' <summary>
    ''' Builds an S3F17 carrier action from the registered carrier: a content map of slot mid and
    ''' substrate ID, then usage and location, then a slot map of slot IDs. Returns -1 on a failed
    ''' carrier read or a nonzero CAACK, otherwise the send result.
    ''' </summary>
    Private Function send_S3F17_info_content(ByVal carid As String) As Integer

        Dim car As New ObdeLia.DshCar(eqid, carid)
        Dim ret As Integer

        ret = car.get()
        If ret < 0 Then
            car = Nothing
            OutLog("  !! S3F17 car info get error")

            Return (-1)
        End If


        '------------------------------------------
        'S3F17 
        Dim i As Integer = 0
        ' i tracks the index of the parameter just added, so list(i) fills the map of that
        ' parameter; the increments must stay paired with the add_para calls.
        Dim act As New ObdeLia.PrilavelCarAction(eqid, 11, carid, DshWpInfo.v_portid)

        act.add_para(5, car.slot_count)
        For j As Integer = 0 To car.slot_count - 1
            act.list(i).content_map.add_info(car.slot_list(j).mid, car.slot_list(j).substid)
        Next
        i += 1

        act.add_para(10, car.usage)
        i += 1

        act.add_para(6, car.location)
        i += 1

        act.add_para(7, car.slot_count)
        For j As Integer = 0 To car.slot_count - 1
            act.list(i).slot_map.add_info(car.slot_list(j).id)
        Next
        i += 1

        ' The response is disposed only when the send succeeded; the action and sender are always
        ' disposed.
        Dim rsp As New ObdeLia.DshCarActionRsp
        Dim send As New ObdeLia.DshS3F17Send(eqid, act)
        ret = send.send_wait(rsp)
        If ret = 0 Then
            If rsp.caack <> 0 Then
                OutLog("!! S3F17 response error caack=" + rsp.caack.ToString())
                ret = -1
            End If
            rsp.Dispose()
        Else
            OutLog("  !! S3F17 cmd_index = 0 send error")
        End If
        act.Dispose()
        send.Dispose()
        Return ret
        '------------------------------------------
    End Function


    ''' <summary>
    ''' Same S3F17 exchange as send_S3F17_info_content but with no parameters, addressed to the
    ''' current port; returns -1 on a failed carrier read or a nonzero CAACK.
    ''' </summary>
    Private Function send_S3F17_info_proceed() As Integer

        Dim car As New ObdeLia.DshCar(eqid, carid)

        Dim ret As Integer
        ret = car.get()
        If ret < 0 Then
            car = Nothing
            OutLog("  !! S3F17 car info get error")
            Return (-1)
        End If

        '------------------------------------------
        'S3F17 
        Dim act As New ObdeLia.PrilavelCarAction(eqid, 11, carid, port)
        Dim send As New ObdeLia.DshS3F17Send(eqid, act)

        Dim rsp As New ObdeLia.DshCarActionRsp
        send = New ObdeLia.DshS3F17Send(eqid, act)
        ret = send.send_wait(rsp)
        If ret = 0 Then
            If rsp.caack <> 0 Then
                OutLog("!! S3F17 response error caack=" + rsp.caack.ToString())
                ret = -1
            End If
            rsp.Dispose()
        Else
            OutLog("  !! S3F17 cmd_index = 0 send error")
        End If
        act.Dispose()
        send.Dispose()
        Return ret
        '------------------------------------------
    End Function

    ''' <summary>
    ''' Appends a line feed so each entry forms its own line in the main form's log.
    ''' </summary>
    Private Sub OutLog(ByVal str As String)
        formMain.fm.OutLog(str + vbLf)
    End Sub

End Class
