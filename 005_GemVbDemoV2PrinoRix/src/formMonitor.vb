' Runs a monitor window for a simulated piece of equipment. It shows state that other code pushes
' in as window messages, and it turns operator clicks into state-variable writes, host messages
' and thread triggers. Other code finds the form through DshWpInfo.wp_monitor, which is set at
' load and cleared on close, and sends messages numbered from 3000 that WndProc maps to text
' boxes, arrows and button enables. Control and access buttons record the mode in DshWpInfo, write
' SVs, refresh the display by messaging the form itself, then send S1F17, S1F15 or S3F27, whose
' replies arrive in Shared callbacks. Step buttons disable themselves and signal the matching WP
' object's trigEvent, and message offsets 20 to 28 re-enable buttons for the next step.
Imports System.Runtime.InteropServices
Imports ObdeLia

Public Class formMonitor
    Public fm As formMain
    ''' <summary>
    ''' Copied from the main form at load and used as the equipment id for every SV, send and
    ''' form-info call below.
    ''' </summary>
    Private eqid As Integer = 0      'EQ id

    Public load_port As Integer = 1     ' ﾛｰﾄﾞしたﾎﾟｰﾄ no.

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub formEqSim_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Pins the form to the top edge, directly right of the main form.
        Me.Top = 0
        fm = PrinoRix.formMain.fm
        eqid = fm.eqid
        Me.Left = fm.Left + fm.Width
        ' Registering here lets other code reach this window, so it must happen before any
        ' messages are expected; FormClosing clears it again.
        DshWpInfo.wp_monitor = Me
        DshWpInfo.set_monitor_state(0)  'stop
        ' Starts with the operation buttons disabled; they are re-enabled only by later window
        ' messages or mode changes.
        init_set()
        ' Clears the port 1 arrow labels (direction 0).
        disp_car_direction(0, 1)
    End Sub

    Private Sub init_set()
        btn_control(False)
        cbCarId.Items.Clear()
        cbCarId.Items.Add("CARID_01")
        cbCarId.Items.Add("CARID_02")
        cbCarId.Items.Add("CARID_03")
        ' Selects CARID_01; WndProc offset 7 later selects by index, so it expects 0 to 2,
        ' matching the three entries added here.
        cbCarId.SelectedIndex = 0
        txtAlarm.Text = ""
        txtTMsg.Text = ""
    End Sub

    Private Sub formEqSim_FormClosing(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Reports state -1 (the 'closing' value) before the references below are cleared.
        Call DshWpInfo.set_monitor_state(-1) 'closing
        class_wp_ope.f_monitor = Nothing
        formMain.fm.btnMonitor.Enabled = True
        DshWpInfo.wp_monitor = Nothing
        class_wp_ope.f_monitor = Nothing
        ' 19 is passed as given; its meaning lies in class_form_info.
        class_form_info.reset_form_info(eqid, 19)
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.Close()
    End Sub

    ''' <summary>
    ''' Shared so the Shared SECS callbacks can log too; it appends a line feed and forwards the
    ''' text to the main form's log.
    ''' </summary>
    Private Shared Sub OutLog(ByVal str As String)
        formMain.fm.OutLog(str & vbLf)
    End Sub

    Private Shared Sub Sleep(ByVal t As Integer)
        System.Threading.Thread.Sleep(t)
    End Sub


    ''' <summary>
    ''' Sets one enabled state on the mode and step buttons together; init_set uses it with False.
    ''' </summary>
    Private Sub btn_control(ByVal f As Boolean)
        btnOnline.Enabled = f
        btnOffline.Enabled = f
        btnRemote.Enabled = f
        btnLocal.Enabled = f
        btnAuto.Enabled = f
        btnManual.Enabled = f
        btnProcStart.Enabled = f
        btnLoad1.Enabled = f
        btnLoad2.Enabled = f
        btnUnload.Enabled = f
        btnLoadEnd.Enabled = f
        btnVerifyId.Enabled = f
        btnSlotMap.Enabled = f
        btnProcStart.Enabled = f
        btnProcEnd.Enabled = f
        btnUnload.Enabled = f
        btnOpenFoup.Enabled = f
    End Sub

    Private Sub disp_state(ByVal str As String)
        OutLog("-- " & str & " --")
        txtNote.Text = str
    End Sub

    ''' <summary>
    ''' ptn picks the label pair (1 gives labFw11/12, 2 gives labFw21/22); dir 0 blanks it, 1 shows
    ''' up arrows, any other value shows down arrows. Any ptn other than 1 or 2 blanks all four
    ''' labels. Example: WndProc offset 1 with WParam 2 and LParam 1 shows ▼ on labFw11 and labFw12.
    ''' </summary>
    Private Sub disp_car_direction(ByVal dir As Integer, ByVal ptn As Integer)
        If ptn = 1 Then
            If dir = 0 Then
                labFw11.Text = ""
                labFw12.Text = ""
            ElseIf dir = 1 Then
                labFw11.Text = "▲"
                labFw12.Text = "▲"
            Else
                labFw11.Text = "▼"
                labFw12.Text = "▼"
            End If
        ElseIf ptn = 2 Then
            If dir = 0 Then
                labFw21.Text = ""
                labFw22.Text = ""
            ElseIf dir = 1 Then
                labFw21.Text = "▲"
                labFw22.Text = "▲"
            Else
                labFw21.Text = "▼"
                labFw22.Text = "▼"
            End If
        Else
            labFw11.Text = ""
            labFw12.Text = ""
            labFw21.Text = ""
            labFw22.Text = ""
        End If
    End Sub

    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As Message)

        ' WParam holds a plain integer for some messages and a pointer to an ANSI string for
        ' others; each case decides which reading applies.
        Dim para As Integer = m.WParam
        Dim str As String

        ' Subtracting 3000 maps message 3000 to case 0, 3008 to case 8, and so on; ids below 3000
        ' give negative cases and fall to Case Else.
        Select Case m.Msg - 3000
            Case 0   'wm_wp_sim_init(3000)
                btn_control(False)
                disp_car_direction(0, 1)
            Case 1   'wm_wp_change_sv 21 (3001)
                ' WParam is the direction and LParam picks the port pair, as in
                ' disp_car_direction.
                disp_car_direction(para, m.LParam)
            Case 2   'wm_wp_term_msg (3002)
            Case 7   'wm_wp_change_lid   (3007)
                Dim id As Integer = m.WParam
                cbCarId.SelectedIndex = id
            Case 8    'wm_wp_change_ppid (3008)
                ' The sender must keep the string memory valid until this handler returns, because
                ' the text is copied only here.
                str = Marshal.PtrToStringAnsi(m.WParam)
                txtPPID.Text = str
            Case 9    'wm_wp_change_prjid (3009)
                str = Marshal.PtrToStringAnsi(m.WParam)
                txtPrjId.Text = str
            Case 10   'wm_wp_change_cjid (3010)
                str = Marshal.PtrToStringAnsi(m.WParam)
                txtCjId.Text = str
            Case 11   'wm_wp_change_usage (3011)
                str = Marshal.PtrToStringAnsi(m.WParam)
                txtUsage.Text = str
            Case 12   'wm_wp_change_location (3012)
                str = Marshal.PtrToStringAnsi(m.WParam)
                txtLocation.Text = str
            Case 13   'wm_wp_change_control (3013)
                Call set_control_mode(m.WParam)
            Case 14   'wm_wp_change_access (3014)
                Call set_access_mode(m.WParam)
            Case 15   'wm_wp_send_tmsg (3015)
                str = Marshal.PtrToStringAnsi(m.WParam)
                txtTMsg.Text = str
            Case 16   'wm_wp_change_state (3016)
                str = Marshal.PtrToStringAnsi(m.WParam)
                txtAlarm.Text = str
            Case 3
                str = Marshal.PtrToStringAnsi(m.WParam)
                txtNote.Text = str
                ' Offset 3 is the only case that also sounds a beep.
                ObdeLia.DshLib.BeepAccept()
            Case 6
                str = Marshal.PtrToStringAnsi(m.WParam)
                txtCTime.Text = str
            Case 4
                Dim cnt As Integer = m.WParam
                txtCount.Text = cnt.ToString
            Case 20    '"SetLoad1Button()", 20)
                ' para 1 enables Load1, para 2 enables Load2, and any other value disables both.
                Dim f As Boolean = (para = 1)
                If f = True Then
                    btnLoad1.Enabled = True
                ElseIf para = 2 Then
                    btnLoad2.Enabled = True
                Else
                    btnLoad1.Enabled = False
                    btnLoad2.Enabled = False
                End If
            Case 21    '"SetLoadEndButton()", 21)
                btnLoadEnd.Enabled = True
            Case 22    '"SetVerifyIdButton()", 22)
                btnVerifyId.Enabled = True
            Case 23    '"SetOpenFoupButton()", 23)
                btnOpenFoup.Enabled = True
            Case 24    '"SetSlotMapButton()", 24)
                btnSlotMap.Enabled = True
            Case 25    ' "SetProcStartButton()", 25)
                btnProcStart.Enabled = True
            Case 26    '"SetProcEndButton()", 26)
                btnProcEnd.Enabled = True
            Case 27    '"SetCloseFoupButton()", 27)
                btnCloseFoup.Enabled = True
            Case 28    '"SetUnloadButton()", 28)
                btnUnload.Enabled = True
            Case 29    '"DisableAllButton()", 29)
                disable_all_btn()
            Case 30    '"ChangePort(long ptn, string str)", 30
                ' LParam picks the port and WParam points to the text. Both boxes are cleared
                ' first, so only one port shows text; a ptn other than 1 or 2 leaves both empty.
                Dim ptn As Integer = m.LParam
                Dim str1 As String = Marshal.PtrToStringAnsi(m.WParam)
                txtPt1.Text = ""
                txtPt2.Text = ""
                If ptn = 1 Then
                    txtPt1.Text = str1
                ElseIf ptn = 2 Then
                    txtPt2.Text = str1
                End If
            Case 31    '"ChangeDock(long ptn, string str)", 31
                ' Same pattern as offset 30, but for the dock boxes.
                Dim ptn As Integer = m.LParam
                Dim str1 As String = Marshal.PtrToStringAnsi(m.WParam)
                txtDock1.Text = ""
                txtDock2.Text = ""
                If ptn = 1 Then
                    txtDock1.Text = str1
                ElseIf ptn = 2 Then
                    txtDock2.Text = str1
                End If
            Case 32    '"ChangeWork(string str)", 32
                str = Marshal.PtrToStringAnsi(m.WParam)
                txtWork.Text = str

            Case Else
        End Select
        ' Runs for every message, handled or not, so normal window processing still takes place.
        MyBase.WndProc(m)
    End Sub


    'LoadPort controls
    '--- Load Port Controls -------------------------------------------------
    Private Sub disable_all_btn()
        ' Disables only the load-port step buttons; the mode buttons keep their state.
        btnLoad1.Enabled = False
        btnLoad2.Enabled = False
        btnLoadEnd.Enabled = False
        btnVerifyId.Enabled = False
        btnOpenFoup.Enabled = False
        btnSlotMap.Enabled = False
        btnProcStart.Enabled = False
        btnProcEnd.Enabled = False
        btnCloseFoup.Enabled = False
        btnUnload.Enabled = False
    End Sub

    '--- EQ セットアップ -------------------------------------------------
    Private Sub set_control_mode(ByVal mode As Integer)
        ' Enables only the transitions allowed from the current mode: offline allows only Online,
        ' local allows Offline and Remote, remote allows Offline and Local. Values other than 0, 1
        ' or 2 change nothing.
        Select Case mode
            Case 0  'offline
                btnOnline.Enabled = True
                btnOffline.Enabled = False
                btnLocal.Enabled = False
                btnRemote.Enabled = False
                txtControl.Text = "OFFLINE"
                ' When offline, access mode does not apply, so its display is blanked.
                txtAcc.Text = " -- "
            Case 1
                btnOnline.Enabled = False
                btnOffline.Enabled = True
                btnLocal.Enabled = False
                btnRemote.Enabled = True
                txtControl.Text = "ONLINE, LOCAL"
            Case 2
                btnOnline.Enabled = False
                btnOffline.Enabled = True
                btnLocal.Enabled = True
                btnRemote.Enabled = False
                txtControl.Text = "ONLINE, REMOTE"
        End Select
    End Sub

    Private Sub set_access_mode(ByVal mode As Integer)
        ' Enables only the opposite button; values other than 0 and 1 are ignored.
        Select Case mode
            Case 0  'manual
                btnAuto.Enabled = True
                btnManual.Enabled = False
                txtAcc.Text = "MANUAL"
            Case 1
                btnAuto.Enabled = False
                btnManual.Enabled = True
                txtAcc.Text = "AUTO"
        End Select
    End Sub

    Private Sub btnOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnOnline.Click
        Dim ei As Integer

        Dim mode As Integer = 1
        ' Sets the shared mode first, so code that reads DshWpInfo sees the new mode before the SV
        ' write and the host report.
        Call DshWpInfo.set_control_mode(mode)
        'change SV
        Dim sv As New DshSV(eqid, 8194)
        ei = sv.set_value(mode)
        ' A negative result is only logged; the display update and the S1F17 send still go ahead.
        If ei < 0 Then
            OutLog("  !! SV_ControlState change fail. ei=" & ei.ToString)
        End If
        sv.Dispose()
        ' SendMessage to this form's own handle runs WndProc before it returns, so the display
        ' updates through the same path as external notifications.
        WinAPI.SendMessage(Me.Handle, wm_msg.WM_control, mode, 0)

        ' 状態変化を通知する
        'Send S1,F17
        Dim s17send As New DshS1F17Send(eqid)
        ' The Shared onlack and cback_s1f17 fields are passed in; the reply is handled later in
        ' callback_s1f17.
        ei = s17send.send_s1f17(onlack, cback_s1f17, 117)
        DshLog.log("  s1f17_send() ei = " & ei.ToString & vbLf)
    End Sub
    ''' <summary>
    ''' Keeping the delegate in a Shared field keeps it reachable, so it is not collected while the
    ''' library may still call it.
    ''' </summary>
    Private Shared cback_s1f17 As New PrilavelCallback.callback_s1f17(AddressOf callback_s1f17)
    Private Shared onlack As Integer
    ''' <summary>
    ''' The ByRef onlack parameter hides the Shared field of the same name; this callback only logs
    ''' it and returns 0.
    ''' </summary>
    Private Shared Function callback_s1f17(ByVal eqid As Integer, ByVal end_status As Integer, _
               ByRef onlack As Integer, ByVal upara As UInt32) As Integer
        DshLog.log("  ! s1f17_send callback  end_status = " & end_status.ToString & vbLf)
        DshLog.log("    onlack = " & onlack.ToString & vbLf)
        Return 0
    End Function
    ''' <summary>
    ''' Same sequence as btnOnline_Click minus the S1F17 report; the Local and Remote buttons use it
    ''' with modes 1 and 2.
    ''' </summary>
    Public Sub change_control(ByVal mode As Integer)
        Call DshWpInfo.set_control_mode(mode)
        Dim ei As Integer
        Dim sv As New DshSV(eqid, 8194)
        ei = sv.set_value(mode)
        If ei < 0 Then
            OutLog("  !! SV_ControlState change fail. ei=" & ei.ToString)
        End If
        sv.Dispose()
        WinAPI.SendMessage(Me.Handle, wm_msg.WM_control, mode, 0)
    End Sub

    Private Sub btnOffline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnOffline.Click
        Dim ei As Integer

        Dim mode As Integer = 0
        Call DshWpInfo.set_control_mode(mode)
        Dim s15send As DshS1F15Send
        'change SV
        Dim sv As New DshSV(eqid, 8194)
        ei = sv.set_value(mode)
        If ei < 0 Then
            OutLog("  !! SV_ControlState change fail. ei=" & ei.ToString)
        End If
        sv.Dispose()
        WinAPI.SendMessage(Me.Handle, wm_msg.WM_control, mode, 0)

        ' 状態変化を通知する
        'Send S1,F15
        s15send = New DshS1F15Send(eqid)
        ei = s15send.send_s1f15(oflack, cback_s1f15, 115)
        DshLog.log("  s1f15_send() ei = " & ei.ToString & vbLf)
    End Sub
    Private Shared cback_s1f15 As New PrilavelCallback.callback_s1f15(AddressOf callback_s1f15)
    Private Shared oflack As Integer
    Private Shared Function callback_s1f15(ByVal eqid As Integer, ByVal end_status As Integer, _
               ByRef oflack As Integer, ByVal upara As UInt32) As Integer
        DshLog.log("  ! send_s1f15 callback() end_status = " & end_status.ToString & vbLf)
        DshLog.log("    oflack = " & oflack.ToString & vbLf)
        Return 0
    End Function

    Private Sub btnAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnAuto.Click
        Dim ei As Integer

        ' Offset 14 in WndProc reads this same 0/1 value.
        Dim mode As Integer = 1   ' 0:MANUAL,  1:AUTO
        Call DshWpInfo.set_access_mode(mode)
        'change SV
        Dim sv As New DshSV(eqid, 8221)
        ei = sv.set_value(mode)
        If ei < 0 Then
            OutLog("  !! SV_Access1Mode change fail. ei=" & ei.ToString)
        End If
        ' One DshSV object is reused for the second access SV by changing its id; a failure on
        ' either write is only logged, and the second write still runs.
        sv.set_id(8222)
        ei = sv.set_value(mode)
        If ei < 0 Then
            OutLog("  !! SV_Access2Mode change fail. ei=" & ei.ToString)
        End If
        sv.Dispose()
        WinAPI.SendMessage(Me.Handle, wm_msg.WM_access, mode, 0)
        ' Runs after DshWpInfo holds the new mode, since send_s3f27 reads it back from there.
        Call send_s3f27()

    End Sub
    Private Sub btnManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles btnManual.Click
        Dim ei As Integer

        Dim mode As Integer = 0
        Call DshWpInfo.set_access_mode(mode)
        'change SV
        Dim sv As New DshSV(eqid, 8221)
        ei = sv.set_value(mode)
        If ei < 0 Then
            OutLog("  !! SV_Access1Mode change fail. ei=" & ei.ToString)
        End If
        sv.set_id(8222)
        ei = sv.set_value(mode)
        If ei < 0 Then
            OutLog("  !! SV_Access2Mode change fail. ei=" & ei.ToString)
        End If
        sv.Dispose()
        WinAPI.SendMessage(Me.Handle, wm_msg.WM_access, mode, 0)
        Call send_s3f27()

    End Sub
    Private Sub send_s3f27()
        'Send S3,F27
        Dim ei As Integer
        ' Reports the current access mode for both ports, 1 and 2.
        Dim acc As New PrilavelPortAccess(eqid, DshWpInfo.get_access_mode)
        acc.add_port(1)   'AccP1
        acc.add_port(2)  'AccP2

        ' einfoa is Shared, so each send replaces the response object held in the field.
        einfoa = New DshPortAccessRsp
        Dim s27send As New PrilavelS3F27Send(eqid, acc)
        ei = s27send.send_s3f27(einfoa, cback_s3f27, 327)
        OutLog("  s3f27_send() ei = " & ei.ToString)
    End Sub
    Private Shared cback_s3f27 As New PrilavelCallback.callback_s3f27(AddressOf callback_s3f27)
    Private Shared einfoa As DshPortAccessRsp
    Private Shared Function callback_s3f27(ByVal eqid As Integer, ByVal end_status As Integer, _
            ByRef einfo As DshPortAccessRsp, ByVal upara As UInt32) As Integer
        DshLog.log("  ! send_s3f27 callback end_status = " & end_status.ToString & vbCrLf)
        If end_status = 0 Then
            ' caack is read only on end_status 0; einfo is disposed on every path.
            OutLog("   caack = " & einfo.caack.ToString & vbCrLf)
        End If
        einfo.Dispose()
        Return 0
    End Function

    '--- 操作ステップ: ボタンが有効になった工程を担当の WP スレッドへ渡す -----------
    Private Sub btnLoadStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnLoad1.Click, btnLoad2.Click, btnLoadEnd.Click, btnVerifyId.Click, btnOpenFoup.Click, btnSlotMap.Click
        ' The clicked button disables itself so the same step cannot be triggered twice; a later
        ' WndProc message re-enables the next button. If wp_load is Nothing, the click only
        ' disables the button.
        CType(sender, Button).Enabled = False
        If DshWpInfo.wp_load IsNot Nothing Then DshWpInfo.wp_load.trigEvent.Set()
    End Sub

    Private Sub btnProcStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnProcStart.Click, btnProcEnd.Click
        CType(sender, Button).Enabled = False
        If DshWpInfo.wp_proc IsNot Nothing Then DshWpInfo.wp_proc.trigEvent.Set()
    End Sub

    Private Sub btnUnloadStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnCloseFoup.Click, btnUnload.Click
        CType(sender, Button).Enabled = False
        If DshWpInfo.wp_unload IsNot Nothing Then DshWpInfo.wp_unload.trigEvent.Set()
    End Sub

    Private Sub btnLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLocal.Click
        change_control(1)
    End Sub

    Private Sub btnRemote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemote.Click
        change_control(2)
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        txtAlarm.Text = ""
        txtTMsg.Text = ""
    End Sub

    '--- 端末ﾒｯｾｰｼﾞ (S10F1) -------------------------------------------------
    Private Sub btnTMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTMsg.Click
        Dim t_info As New DshTermMsg
        ' Sends whatever is currently in txtTMsg, the same box that offset 15 messages and
        ' btnReset overwrite.
        t_info.set_info(1, txtTMsg.Text)
        Dim s10f1_info As New DshS10F1Send(eqid, t_info)
        Dim ei As Integer = s10f1_info.send_s10f1(ackc10, cback_s10f1, 1001)
        OutLog("  s10f1_send() ei = " & ei.ToString)
    End Sub
    Private Shared cback_s10f1 As New PrilavelCallback.callback_s10f1(AddressOf callback_s10f1)
    Private Shared ackc10 As Integer
    Private Shared Function callback_s10f1(ByVal eqid As Integer, ByVal end_status As Integer, _
               ByRef ackc10 As Integer, ByVal upara As UInt32) As Integer
        DshLog.log("  ! send_s10f1 callback() end_status = " & end_status.ToString & vbLf)
        DshLog.log("    ackc10 = " & ackc10.ToString & vbLf)
        Return 0
    End Function

End Class
