' Drives one load port through a recipe, process job and control job sequence on a background
' thread, using SECS messages (S15F13, S16F11, S14F9, S14F11) and S6F11 collection events. The
' constructor prepares the queue, event and message buffer and registers the instance in
' DshWpInfo. start_proc then picks the host-side or equipment-side loop depending on which side
' the main form reports. Each loop blocks on trigEvent, reads the queued message into qmsg and
' switches on the state number kept in DshWpInfo. set_state writes that number both here and in
' DshWpInfo, so the loop always acts on the shared copy.
Imports System.Threading
Imports ObdeLia
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Public Class WpProc
    Private fm As formMain
    ''' <summary>
    ''' Shared across instances and refreshed in start_proc; the target for the process lamp
    ''' messages.
    ''' </summary>
    Private Shared h_main As IntPtr
    Public eqid As Integer = 0
    Dim sv_class As DshSV
    Dim car_class As DshCar
    ''' <summary>
    ''' Current job identifiers. They are filled from DshWpInfo or the job list during the sequence
    ''' and reused by later states, such as prjid in EQ state 14 and cjid in states 15 and 16.
    ''' </summary>
    Dim carid, rcpid, prjid, prj_state, cjid As String
    Dim cj_state As Integer
    Dim load_car_access_status As Integer
    Dim wp_info As DshWpInfo
    Public Shared activated As Boolean = False
    ''' <summary>
    ''' Shared response buffer for S16F11; send_prj_info replaces it before each send.
    ''' </summary>
    Private Shared s16f11_rsp As New ObdeLia.DshS16Rsp
    ''' <summary>
    ''' Auto-reset, so each Set releases exactly one wait in the worker loop. error_abort also sets
    ''' it so that a blocked loop wakes up and sees abort_flag.
    ''' </summary>
    Public trigEvent As AutoResetEvent
    ''' <summary>
    ''' Monitor window handle, read from DshWpInfo in start_proc. Every send_monitor_* and
    ''' disp_state call targets it.
    ''' </summary>
    Public Shared h_monitor As IntPtr
    Dim wp_thread As Thread

    ''' <summary>
    ''' Local copy of the state number. The loops read the authoritative value from
    ''' DshWpInfo.get_proc_state on each pass.
    ''' </summary>
    Public state As Integer = 0
    ''' <summary>
    ''' Zero keeps the worker loop running; any other value ends it after the current pass or
    ''' wakeup.
    ''' </summary>
    Public abort_flag As Integer = 0
    ''' <summary>
    ''' Port number taken from DshWpInfo in state 101. It is passed as lParam with the monitor text
    ''' messages and the WM_dir message.
    ''' </summary>
    Public port As Integer = 1

    ''' <summary>
    ''' Queue of up to 16 entries, handed to wp_func.wait_msg together with qmsg each time trigEvent
    ''' fires.
    ''' </summary>
    Public msg_queue As DshList
    ''' <summary>
    ''' Holds the last message read. When a state sets bypass_wait_flag, the next pass skips the
    ''' wait, so qmsg still carries the previous message.
    ''' </summary>
    Public qmsg As DshWpInfo.DSH_WP_MSG
    ''' <summary>
    ''' 1 while a worker loop is running, 0 after it leaves normally. Shared, so it reflects the
    ''' last loop started.
    ''' </summary>
    Public Shared active_flag As Integer
    Dim rsp_s15f13 As New ObdeLia.RecipeResponse
    Private Shared s14f9_rsp As ObdeLia.ControlJobResponse
    Private Shared s14f11_rsp As ObdeLia.ControlJobResponse

    ''' <summary>
    ''' Requires formMain.fm to exist, since its handle is read here. Registering Me in
    ''' DshWpInfo.wp_proc lets code elsewhere reach this instance; the state starts at 0 until
    ''' start_proc sets 101.
    ''' </summary>
    Public Sub New()
        set_state(0)
        fm = formMain.fm
        h_main = fm.Handle
        trigEvent = New AutoResetEvent(False)
        msg_queue = New DshList(16)
        wp_info = New DshWpInfo()
        qmsg = New DshWpInfo.DSH_WP_MSG
        DshWpInfo.wp_proc = Me
    End Sub

    ''' <summary>
    ''' Keeps the local field and DshWpInfo in step. Assigning state directly, as both loops do at
    ''' start, does not update DshWpInfo.
    ''' </summary>
    Private Sub set_state(ByVal st As Integer)
        state = st
        DshWpInfo.set_proc_state(st)
    End Sub

    ''' <summary>
    ''' Must follow construction, because it uses fm and trigEvent. Calling it again replaces
    ''' wp_thread while any earlier thread keeps running.
    ''' </summary>
    Public Sub start_proc()
        eqid = DshWpInfo.eqid
        h_main = fm.Handle
        h_monitor = DshWpInfo.get_monitor_handle
        set_state(101)
        ' Side 0 runs the host sequence; any other value runs the equipment sequence.
        If fm.get_side = 0 Then
            wp_thread = New Thread(AddressOf HOST_proc_thread)
        Else
            wp_thread = New Thread(AddressOf EQ_proc_thread)
        End If
        wp_thread.Start()
    End Sub

    ''' <summary>
    ''' Aborts the thread, so the loop's exit path that resets active_flag to 0 does not run.
    ''' </summary>
    Public Sub stop_proc()
        wp_thread.Abort()
    End Sub

    ''' <summary>
    ''' Overwritten when state 101 reads the carrier id from DshWpInfo.
    ''' </summary>
    Public Sub set_carid(ByVal cid As String)
        carid = cid
    End Sub

    Public Sub set_abort_flag()
        abort_flag = 1
    End Sub

    ''' <summary>
    ''' Logs, raises the abort flag and wakes the loop. The caller's Continue While then fails the
    ''' While test, and the loop ends.
    ''' </summary>
    Private Sub error_abort(ByVal err_str As String)
        OutLog(err_str)
        abort_flag = 1
        trigEvent.Set()
    End Sub

    ''' <summary>
    ''' Equipment-side sequence: 101 waits for S15F13, 9 for S16F11, 10 for S14F9. States 11 to 15
    ''' then chain without new messages, and 16 waits for S14F11 before returning to 101. Any failed
    ''' S6F11 ends the thread through error_abort.
    ''' </summary>
    Private Sub EQ_proc_thread()
        Dim ret As Integer
        active_flag = 1
        state = 101
        Dim bypass_wait_flag As Integer = 0
        sv_class = New DshSV()
        car_class = New DshCar()
        While (abort_flag = 0)
            ' With bypass set, the pass only sleeps 100 ms and reuses the old qmsg. That is how
            ' automatic states advance. Example: after state 10 sets 11 with bypass, the next pass
            ' runs state 11 within about 100 ms.
            If bypass_wait_flag = 0 Then
                trigEvent.WaitOne()
                ret = wp_func.wait_msg(abort_flag, msg_queue, qmsg)

                If abort_flag <> 0 Then
                    Exit While
                End If
            Else
                Thread.Sleep(100)
            End If
            bypass_wait_flag = 0
            ' The state is reread from DshWpInfo each pass, so a state set elsewhere through
            ' DshWpInfo takes effect here.
            state = DshWpInfo.get_proc_state
            Select Case state
                Case 101
                    ' A message of any other type is dropped, and the state stays at 101.
                    If qmsg.code <> DshWpInfo.REQ_MSG_S15F13 Then
                        Continue While
                    End If
                    WinAPI.SendMessage(h_main, wm_msg.WM_proc_lamp, 1, 0)
                    port = DshWpInfo.get_port()
                    carid = DshWpInfo.get_carid()
                    send_monitor_pt_dock("", "", carid)

                    rcpid = DshWpInfo.get_rcpid()
                    ' The recipe id is published under SV 8226 before the monitor is told, so a
                    ' later event report can carry it.
                    sv_class.set_id(8226)
                    sv_class.set_value(rcpid)

                    send_monitor_msg(wm_msg.WM_rcpid, rcpid)
                    set_state(9)
                Case 9
                    If qmsg.code <> DshWpInfo.REQ_MSG_S16F11 Then
                        Continue While
                    End If
                    prjid = DshWpInfo.get_prjid()
                    sv_class.set_id(8227)
                    sv_class.set_value(prjid)

                    send_monitor_msg(wm_msg.WM_prjid, prjid)

                    ' The process job state is set into SV 8228 before the event is sent, so the
                    ' report carries the new state.
                    prj_state = "PRJOBPOOLED"
                    sv_class.set_id(8228)
                    sv_class.set_value(prj_state)

                    ret = send_s6f11_wait(15801)        ' CEID 15801 CE_PrJobPooled

                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_PrJobPooled")
                        Continue While
                    End If
                    set_state(10)

                    disp_state(" Process Job Ready, ﾎｽﾄ Control Job待ち")
                Case 10
                    If qmsg.code <> DshWpInfo.REQ_MSG_S14F9 Then
                        Continue While
                    End If
                    cjid = DshWpInfo.get_cjid()
                    ' The control job object is created, stored with state 0 and disposed at once.
                    ' Only the id is kept, in cjid.
                    Dim cj As New ControlJob(cjid)
                    cj_state = 0
                    cj.state = cj_state
                    cj.set()
                    cj.Dispose()
                    sv_class.set_id(8229)
                    sv_class.set_value(cjid)

                    send_monitor_msg(wm_msg.WM_cjid, cjid)

                    sv_class.set_id(8230)
                    sv_class.set_value(cj_state)
                    ret = send_s6f11_wait(15809)        ' CEID 15809 CE_CJobSelected

                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_CJobSelected")
                        Continue While
                    End If
                    set_state(11)
                    ' With bypass set, state 11 runs without waiting for another message.
                    bypass_wait_flag = 1
                Case 11
                    disp_state(" Control Job Ready, 処理開始待ち")
                    set_state(12)
                    Thread.Sleep(100)
                    bypass_wait_flag = 1
                ' Sends five events in fixed order: ExecBegan, PrJobSetup, CarInAccess,
                ' SubstInProcess, PrJobProcessing. SV 8228 changes to SETTINGUP before the second
                ' and to PROCESSING before the fifth; a failure at any step stops the rest.
                Case 12
                    send_monitor_msg(wm_msg.WM_btnProcStart, 0)
                    cj_state = 3
                    sv_class.set_id(8230)
                    sv_class.set_value(cj_state)
                    disp_state(" 処理中, 処理終了待ち")
                    ret = send_s6f11_wait(15810) ' CEID 15810 CE_ExecBegan
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_ExecBegan")
                        Continue While
                    End If
                    prj_state = "SETTINGUP"
                    sv_class.set_id(8228)
                    sv_class.set_value(prj_state)
                    ret = send_s6f11_wait(15811) ' CEID 15811 CE_PrJobSetup
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_PrJobSetup")
                        Continue While
                    End If
                    ret = send_s6f11_wait(15812)    ' CEID 15812 CE_CarInAccess
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_CarInAccess")
                        Continue While
                    End If
                    ret = send_s6f11_wait(15814) ' CEID 15814 CE_SubstInProcess
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_SubstInProcess")
                        Continue While
                    End If
                    prj_state = "PROCESSING"
                    sv_class.set_id(8228)
                    sv_class.set_value(prj_state)
                    ret = send_s6f11_wait(15815) ' CEID 15815 CE_PrJobProcessing
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_PrJobProcessing")
                        Continue While
                    End If
                    ' After the 1 s pause, the sequence moves straight on to completion through
                    ' state 13.
                    Thread.Sleep(1000)
                    set_state(13)
                    disp_state(" 処理終了")

                    bypass_wait_flag = 1
                Case 13
                    send_monitor_msg(wm_msg.WM_btnProcEnd, 0)
                    ' wParam 2 with the port number as lParam; the same call appears in the host
                    ' sequence's state 13.
                    WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 2, port)
                    ' Load carrier access status 2 goes into SV 8221 before
                    ' SubstProcessingComplete is reported.
                    load_car_access_status = 2
                    sv_class.set_id(8221)
                    sv_class.set_value(load_car_access_status)
                    ret = send_s6f11_wait(15816) ' CEID 15816 CE_SubstProcessingComplete
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_SubstProcessingComplete")
                        Continue While
                    End If
                    prj_state = "PROCCOMPLETE"
                    sv_class.set_id(8228)
                    sv_class.set_value(prj_state)

                    ret = send_s6f11_wait(15817)     ' CEID 15817 CE_ProcessingComplete

                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_ProcessingComplete")
                        Continue While
                    End If
                    prj_state = "PRJOBCOMPLETE"
                    sv_class.set_id(8228)
                    sv_class.set_value(prj_state)

                    ret = send_s6f11_wait(15825)         ' CEID 15825 CE_PrJobComplete

                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_PrJobComplete")
                        Continue While
                    End If
                    set_state(14)
                    disp_state(" PRJ COMPLETE")
                    bypass_wait_flag = 1
                ' Deletes the process job named by prjid, which state 9 saved.
                Case 14
                    Dim pr As New DshPrj
                    pr.delete(prjid)
                    pr.Dispose()
                    set_state(15)                                ' 状態 15 Host CJ 状態変更 PRJ COMPLE待ち
                    bypass_wait_flag = 1
                ' Control job state 5 is written both to SV 8230 and to the stored job before
                ' CJobComplete is sent. No bypass is set, so the loop then waits for the S14F11
                ' that state 16 expects.
                Case 15
                    cj_state = 5
                    sv_class.set_id(8230)
                    sv_class.set_value(cj_state)
                    Dim cj As New ControlJob
                    cj.id = cjid
                    cj.state = cj_state
                    cj.set()

                    ret = send_s6f11_wait(15826)         ' CEID 15826 CE_CJobComplete
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_CJobComplete")
                        Continue While
                    End If
                    set_state(16)                ' 状態 16 Host CE 送信 CJC待ち
                    disp_state(" CJ COMPLETE, ﾎｽﾄ CJ削除要求待ち")
                ' The stored control job is deleted and SV 8230 is reset to 0 before CJobDeleted
                ' is reported. The unload request then goes through DshWpInfo, and the state
                ' returns to 101 for the next carrier.
                Case 16
                    If qmsg.code <> DshWpInfo.REQ_MSG_S14F11 Then
                        Continue While
                    End If
                    Dim cj As New ControlJob
                    cj.delete(cjid)
                    cj_state = 0
                    sv_class.set_id(8230)
                    sv_class.set_value(cj_state)

                    ret = send_s6f11_wait(15827)         ' CEID 15827 CE_CJobDeleted
                    If ret <> 0 Then
                        error_abort("S6F11 send error CEID = CE_CJobDeleted")
                        Continue While
                    End If

                    WinAPI.SendMessage(h_main, wm_msg.WM_proc_lamp, 0, 0)
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_UNLOAD, DshWpInfo.REQ_UNLOAD, 0, 0, IntPtr.Zero, IntPtr.Zero)

                    disp_state(" CJ 削除完了, FOUP閉待ち")

                    set_state(101)
                ' An unknown state changes nothing; the loop waits for the next trigger.
                Case Else

            End Select
        End While
        ' Reached only after a normal loop exit, that is, when abort_flag is nonzero.
        active_flag = 0

    End Sub

    ''' <summary>
    ''' Host-side sequence. It sends recipe, process job and control job data out itself, then
    ''' follows the job through S6F11 messages from the other side. Any negative send result sets
    ''' abort_flag and ends the loop at the next While check.
    ''' </summary>
    Private Sub HOST_proc_thread()
        ' Prepares the collection event table before the first message is handled.
        WP_MSG.setup_proc_ce_wp_tab()
        Dim ret As Integer
        active_flag = 1
        state = 101
        Dim bypass_wait_flag As Integer = 0
        sv_class = New DshSV()
        car_class = New DshCar()
        While (abort_flag = 0)
            If bypass_wait_flag = 0 Then
                trigEvent.WaitOne()
                ret = wp_func.wait_msg(abort_flag, msg_queue, qmsg)

                If abort_flag <> 0 Then
                    Exit While
                End If
            Else
                Thread.Sleep(100)
            End If
            bypass_wait_flag = 0
            state = DshWpInfo.get_proc_state
            Select Case state
                Case 101
                    If qmsg.code <> DshWpInfo.REQ_PROC Then
                        Continue While
                    End If
                    WinAPI.SendMessage(h_main, wm_msg.WM_proc_lamp, 1, 0)

                    port = DshWpInfo.get_port()
                    carid = DshWpInfo.get_carid()
                    send_monitor_pt_dock("", "", carid)
                    OutLog("???? Porc carid=" + carid)

                    rcpid = DshWpInfo.get_rcpid()
                    sv_class.set_id(8226)
                    sv_class.set_value(rcpid)

                    send_monitor_msg(wm_msg.WM_rcpid, rcpid)

                    ' If the recipe cannot be sent, the state stays at 101 and the thread stops.
                    ret = send_rcp_info()
                    If ret < 0 Then
                        abort_flag = 1
                    Else
                        set_state(9)
                        disp_state(" Process Program Ready, ﾎｽﾄ Process Job待ち")

                        Thread.Sleep(100)
                        ' Bypass makes state 9 run on the next pass without a new message.
                        bypass_wait_flag = 1
                    End If
                ' No message check, because this state is reached only through the bypass from
                ' 101. The state is set to 10 before send_prj_info, so it is already 10 when that
                ' send fails and the thread stops.
                Case 9
                    prjid = DshWpInfo.get_prjid()
                    sv_class.set_id(8227)
                    sv_class.set_value(prjid)

                    send_monitor_msg(wm_msg.WM_prjid, prjid)
                    set_state(10)

                    ret = send_prj_info()
                    If ret < 0 Then
                        abort_flag = 1
                    Else
                        prj_state = "PRJOBPOOLED"
                        sv_class.set_id(8228)
                        sv_class.set_value(prj_state)
                        disp_state(" Process Job Ready, ﾎｽﾄ Control Job待ち")
                    End If
                ' Entered on an S6F11 from the other side. The control job is read, stored with
                ' state 0, and then sent with S14F9 through send_cj_info.
                Case 10
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then
                        Continue While
                    End If
                    cjid = DshWpInfo.get_cjid()
                    Dim cj As New ControlJob(cjid)
                    cj.get()                            ' 状態取得
                    cj_state = 0
                    cj.state = cj_state
                    Call cj.set()                      ' セット
                    cj.Dispose()                       ' DshObj 破棄
                    sv_class.set_id(8229)
                    sv_class.set_value(cjid)

                    send_monitor_msg(wm_msg.WM_cjid, cjid)
                    ret = send_cj_info()
                    If ret < 0 Then
                        abort_flag = 1
                    Else
                        sv_class.set_id(8230)
                        sv_class.set_value(cj_state)
                        set_state(11)
                        disp_state(" Control Job Ready")
                    End If
                ' This case leaves the state at 11, so the loop moves on only when
                ' DshWpInfo.get_proc_state reports another state.
                Case 11
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then
                        Continue While
                    End If
                    disp_state(" Control Job Ready, 処理開始待ち")

                ' Both process job states are set into SV 8228 in turn, SETTINGUP and then
                ' PROCESSING, so only the last value remains.
                Case 12
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then
                        Continue While
                    End If
                    send_monitor_msg(wm_msg.WM_btnProcStart, 0)

                    cj_state = 3
                    sv_class.set_id(8230)
                    sv_class.set_value(cj_state)

                    disp_state(" 処理中, 処理終了待ち")
                    set_state(13)

                    prj_state = "SETTINGUP"
                    sv_class.set_id(8228)
                    sv_class.set_value(prj_state)

                    prj_state = "PROCESSING"
                    sv_class.set_id(8228)
                    sv_class.set_value(prj_state)
                ' Same SV updates as the equipment side's completion, but no events are sent;
                ' PROCCOMPLETE is at once replaced by PRJOBCOMPLETE.
                Case 13
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then
                        Continue While
                    End If
                    disp_state(" 処理終了")
                    send_monitor_msg(wm_msg.WM_btnProcEnd, 1)
                    WinAPI.SendMessage(h_monitor, wm_msg.WM_dir, 2, port)

                    load_car_access_status = 2
                    sv_class.set_id(8221)
                    sv_class.set_value(load_car_access_status)

                    prj_state = "PROCCOMPLETE"
                    sv_class.set_id(8228)
                    sv_class.set_value(prj_state)

                    prj_state = "PRJOBCOMPLETE"
                    sv_class.set_id(8228)
                    sv_class.set_value(prj_state)

                    set_state(14)
                ' Like state 11, this case does not change the state number; only a state set
                ' through DshWpInfo moves the loop on.
                Case 14
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then
                        Continue While
                    End If
                    disp_state(" PRJ COMPLETE")

                ' Marks the stored control job with state 5 and then asks the other side, through
                ' S14F11, to delete it. The state is not advanced here.
                Case 15
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then
                        Continue While
                    End If
                    cj_state = 5
                    sv_class.set_id(8230)
                    sv_class.set_value(cj_state)

                    Dim cj As New ControlJob
                    cj.get(cjid)
                    cj.state = cj_state
                    cj.set()

                    ret = send_cj_delete()                                          ' CJ 削除
                    If ret < 0 Then
                        abort_flag = 1
                    Else
                        cj.Dispose()
                        disp_state(" CJ COMPLETE, ﾎｽﾄ CJ削除要求待ち")
                    End If
                ' Completes the cycle as the equipment side does, but without deleting anything
                ' locally. Lamp off, unload request, then back to 101.
                Case 16
                    If qmsg.code <> DshWpInfo.REQ_MSG_S6F11 Then
                        Continue While
                    End If
                    Dim cj As New ControlJob
                    cj_state = 0
                    sv_class.set_id(8230)
                    sv_class.set_value(cj_state)

                    WinAPI.SendMessage(h_main, wm_msg.WM_proc_lamp, 0, 0)

                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_UNLOAD, DshWpInfo.REQ_UNLOAD, 0, 0, IntPtr.Zero, IntPtr.Zero)

                    disp_state(" CJ 削除完了, FOUP閉待ち")

                    set_state(101)
                Case Else

            End Select
        End While
        active_flag = 0
    End Sub

    ''' <summary>
    ''' Returns send_wait's result unchanged; 0 means sent. The event name from DshCE is used only
    ''' for the log line.
    ''' </summary>
    Private Function send_s6f11_wait(ByVal ceid As UInt32) As Integer
        Dim s6f11 As DshS6F11Send
        Dim ret As Integer
        s6f11 = New DshS6F11Send
        ret = s6f11.send_wait(ceid)
        Dim ce As New ObdeLia.DshCE(ceid)
        If ret = 0 Then
            OutLog("  s6f11 ceid=" + ceid.ToString + "  " + ce.name)
        Else
            OutLog("  s6f11 send error ei=" + ret.ToString + " ceid=" + ceid.ToString() + "  " + ce.name)
        End If
        ce.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' Integer overload: the value goes in wParam, and lParam is 0.
    ''' </summary>
    Private Sub send_monitor_msg(ByVal wm As Integer, ByVal wPar As Integer)
        WinAPI.SendMessage(h_monitor, wm, wPar, 0)
    End Sub

    ''' <summary>
    ''' The text is copied into ANSI COM task memory and freed right after SendMessage returns, so
    ''' the receiver must copy it during the call.
    ''' </summary>
    Private Sub send_monitor_msg(ByVal wm As Integer, ByVal wPar As String)
        Dim ptr As IntPtr

        ptr = Marshal.StringToCoTaskMemAnsi(wPar)
        WinAPI.SendMessage(h_monitor, wm, ptr, 0)
        Marshal.FreeCoTaskMem(ptr)
    End Sub

    ''' <summary>
    ''' Three messages for the three text boxes, each with its own temporary ANSI buffer and the
    ''' current port in lParam. Callers pass empty strings for the first two.
    ''' </summary>
    Private Sub send_monitor_pt_dock(ByVal pt_txt As String,
                                     ByVal dock_txt As String,
                                     ByVal work_txt As String)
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
    ''' Returns quietly while the monitor reports state -1.
    ''' </summary>
    Private Sub disp_state(ByVal str As String)
        If DshWpInfo.get_monitor_state = -1 Then
            Exit Sub
        End If
        Dim ptr As IntPtr = Marshal.StringToCoTaskMemAnsi(str)
        WinAPI.SendMessage(h_monitor, wm_msg.WM_state, ptr, 0)
        Marshal.FreeCoTaskMem(ptr)

    End Sub

    ''' <summary>
    ''' Appends a line feed so that each call becomes one log line in the main form.
    ''' </summary>
    Private Sub OutLog(ByVal str As String)
        formMain.fm.OutLog(str + vbLf)
    End Sub

    ''' <summary>
    ''' Reads the recipe id for DshWpInfo.job_index into a 256-byte buffer and loads that recipe. It
    ''' sends S15F13 and waits for the reply. Returns -1 when the id is missing, the recipe is
    ''' unknown or rmack is nonzero; otherwise it returns send_wait's result.
    ''' </summary>
    Private Function send_rcp_info() As Integer
        OutLog("===== send_s15f13_info() ")
        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(256)
        Dim ret As Integer = job_list.JOB_get_rcpid(DshWpInfo.job_index, ptr)
        If ret < 0 Then
            OutLog("  !! rcpid not get")
            MessageBox.Show("  !! rcpid not found")
            Marshal.FreeCoTaskMem(ptr)
            Return -1
        End If
        rcpid = Marshal.PtrToStringAnsi(ptr)
        Marshal.FreeCoTaskMem(ptr)

        ' The recipe is looked up under the equipment id taken in start_proc.
        Dim rc As New ObdeLia.DshRecipe(eqid)
        ret = rc.get(rcpid)
        If ret < 0 Then
            OutLog("  !! rcpid not found")
            Return -1
        End If

        Dim s15f13 As New ObdeLia.PrilavelS15F13Send(eqid, 0, rc)
        rsp_s15f13 = New ObdeLia.RecipeResponse()  ' a new one each send, as each is disposed below
        ret = s15f13.send_wait(rsp_s15f13)
        If ret = 0 Then
            ' Any nonzero rmack counts as a rejection, even when the send itself succeeded.
            If rsp_s15f13.rmack <> 0 Then
                OutLog("  !! S15F13 rmack = " + rsp_s15f13.ToString())
                ret = -1
            End If
            rsp_s15f13.Dispose()
        End If
        If ret < 0 Then
            OutLog("  !! S15F13 Send error")
        End If
        rc.Dispose()
        s15f13.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' Same pattern as send_rcp_info for the process job: the id comes from the job list, the job
    ''' is loaded, and S16F11 is sent. Here success needs acka equal to 1, not 0.
    ''' </summary>
    Private Function send_prj_info() As Integer
        Dim ret As Integer
        OutLog("  send_prj_info() DshWpInfo.job_index=" + DshWpInfo.job_index.ToString)
        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(256)
        ret = job_list.JOB_get_prjid(DshWpInfo.job_index, ptr)
        If ret < 0 Then
            OutLog("  !! prjid not get")
            Marshal.FreeCoTaskMem(ptr)
            MessageBox.Show("  !! prjid not found")
            Return -1
        End If
        prjid = Marshal.PtrToStringAnsi(ptr)
        Marshal.FreeCoTaskMem(ptr)

        Dim prj As New ObdeLia.DshPrj(eqid)
        ret = prj.get(prjid)
        If ret < 0 Then
            OutLog("  !! prjid not found")
            MessageBox.Show("  !! prjid not found-2")
            Return -1
        End If
        Dim s16f11 As New ObdeLia.PrilavelS16F11Send(eqid, prj)
        s16f11_rsp = New ObdeLia.DshS16Rsp()  ' a new one each send, as each is disposed below
        ret = s16f11.send_wait(s16f11_rsp)
        s16f11.Dispose()
        If ret = 0 Then
            ' Example: send_wait returns 0 and acka is 0, so the result becomes -1 and the host
            ' loop stops.
            If s16f11_rsp.acka <> 1 Then
                OutLog("  !! S16F11 acka error")
                ret = -1
            End If
            s16f11_rsp.Dispose()
        Else
            OutLog("  !! S16F11 Send error")
        End If
        prj.Dispose()
        s16f11.Dispose()
        Return ret
    End Function

    ''' <summary>
    ''' Fetches cjid from the job list, loads the control job and sends it with S14F9. objack must
    ''' be 0. The result is reduced to 0 or -1, so the caller's ret &lt; 0 test catches every
    ''' failure.
    ''' </summary>
    Private Function send_cj_info() As Integer
        Dim ret As Integer
        OutLog("  send_cj_info() DshWpInfo.job_index=" + DshWpInfo.job_index.ToString)
        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(256)
        ret = job_list.JOB_get_cjid(DshWpInfo.job_index, ptr)
        If ret < 0 Then
            Marshal.FreeCoTaskMem(ptr)
            OutLog("  !! cjid not get")
            MessageBox.Show("  !! cjid not found")
            Return -1
        End If
        cjid = Marshal.PtrToStringAnsi(ptr)
        Marshal.FreeCoTaskMem(ptr)

        Dim cj As New ObdeLia.ControlJob(eqid)
        ret = cj.get(cjid)
        If ret < 0 Then
            OutLog("!! objid  not found")
            MessageBox.Show("  !! cjid not found")
            Return -1
        End If

        s14f9_rsp = New ObdeLia.ControlJobResponse()

        ' attr_count is read before the sender is built and written back after the send.
        Dim cnt As Integer = cj.attr_count
        Dim s14f9 As New ObdeLia.PrilavelS14F9Send(eqid, cj)
        ret = s14f9.send_wait(s14f9_rsp)

        cj.Dispose()
        s14f9.Dispose()

        If ret = 0 Then
            If s14f9_rsp.objack <> 0 Then
                OutLog("  S14F9 objack error")
                ret = -1
            End If
            s14f9_rsp.Dispose()
        Else
            OutLog("  !! S14F9 Send error")
        End If
        cj.attr_count = cnt
        Return If(ret = 0, 0, -1)
    End Function

    ''' <summary>
    ''' Same flow as send_cj_info, but it sends S14F11 to request deletion of the control job and
    ''' checks that reply's objack.
    ''' </summary>
    Private Function send_cj_delete() As Integer
        Dim ret As Integer
        OutLog("  send_cj_delete() DshWpInfo.job_index=" + DshWpInfo.job_index.ToString)
        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(256)
        ret = job_list.JOB_get_cjid(DshWpInfo.job_index, ptr)
        If ret < 0 Then
            Marshal.FreeCoTaskMem(ptr)
            OutLog("  !! cjid not get")
            MessageBox.Show("  !! cjid not found")
            Return -1
        End If
        cjid = Marshal.PtrToStringAnsi(ptr)
        Marshal.FreeCoTaskMem(ptr)

        Dim cj As New ObdeLia.ControlJob(eqid)
        ret = cj.get(cjid)
        If ret < 0 Then
            OutLog("!! objid  not found")
            MessageBox.Show("  !! cjid not found")
            Return -1
        End If

        s14f11_rsp = New ObdeLia.ControlJobResponse()

        Dim cnt As Integer = cj.attr_count
        Dim s14f11 As New ObdeLia.PrilavelS14F11Send(eqid, cj)
        ret = s14f11.send_wait(s14f11_rsp)

        cj.Dispose()
        s14f11.Dispose()

        If ret = 0 Then
            If s14f11_rsp.objack <> 0 Then
                OutLog("  S14F11 objack error")
                ret = -1
            End If
            s14f11_rsp.Dispose()
        Else
            OutLog("  !! S14F11 Send error")
        End If
        cj.attr_count = cnt
        Return If(ret = 0, 0, -1)
    End Function

End Class
