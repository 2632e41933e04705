' A form that builds and sends three kinds of port requests for one equipment id. The first is a
' single-port action with name/value parameters (S3F25), the second sets an access mode for a list
' of ports (S3F27), and the third is a group action with parameters (S3F23). Each section runs in
' the same order: an init step resets its request object and list box, add steps append entries,
' and send hands the request to a sender object along with a shared callback delegate. Each
' callback logs the end status, shows the response only when the status is zero, and then disposes
' it.
Imports ObdeLia

Public Class formPort
    ''' <summary>
    ''' Used as the index into formid.fPORT and as the equipment id given to every sender and to
    ''' PrilavelPortAccess.
    ''' </summary>
    Public eqid As Integer = 0
    Dim port_info As DshPortAction
    Dim para_count As Integer = 0
    Dim rsp_info As PrilavelPortActionRsp
    Dim acc_info As PrilavelPortAccess
    Dim rspacc_info As DshPortAccessRsp
    Dim gport_info As New DshPortGroupAction
    Dim gpara_count As Integer = 0
    Dim grsp_info As PrilavelPortActionRsp

    ''' <summary>
    ''' The delegates live in shared fields, so every send passes the same instances and they stay
    ''' referenced while the type is loaded.
    ''' </summary>
    Private Shared cback_s3f25 As New PrilavelCallback.callback_s3f25(AddressOf callback_s3f25)
    Private Shared cback_s3f27 As New PrilavelCallback.callback_s3f27(AddressOf callback_s3f27)
    Private Shared cback_s3f23 As New PrilavelCallback.callback_s3f23(AddressOf callback_s3f23)

    ''' <summary>
    ''' Logs the text through DshLog, then calls CrLf on the main form.
    ''' </summary>
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str)
        formid.fm.CrLf()
    End Sub

    Private Sub formPort_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = 0
        ' Places this form at the top of the screen, just to the right of the main form.
        Me.Left = formid.fm.Left + formid.fm.Width

        port_info = New DshPortAction
        acc_info = New PrilavelPortAccess

        cbAction.Items.Clear()
        cbAction.Items.Add("ReserveAtPort")
        cbAction.Items.Add("CancelReserveAtPort")
        cbAction.Items.Add("ChangeServiceStatus")
        cbAction.SelectedIndex = 0

        cbPort.Items.Clear()
        cbPort.Items.Add("Port-1")
        cbPort.Items.Add("Port-2")
        cbPort.SelectedIndex = 0

        cbPname.Items.Clear()
        cbPname.Items.Add("PARA00001")
        cbPname.Items.Add("PARA00002")
        cbPname.Items.Add("PARA00003")
        cbPname.SelectedIndex = 0

        cbPval.Items.Clear()
        cbPval.Items.Add("PVAL00001")
        cbPval.Items.Add("PVAL00002")
        cbPval.Items.Add("PVAL00003")
        cbPval.SelectedIndex = 0

        cbAccess.Items.Clear()
        cbAccess.Items.Add("Manual")
        cbAccess.Items.Add("Auto")
        cbAccess.SelectedIndex = 0

        cbPortA.Items.Clear()
        cbPortA.Items.Add("Port-1")
        cbPortA.Items.Add("Port-2")
        cbPortA.SelectedIndex = 0

        '--- group 

        cbGAction.Items.Clear()
        cbGAction.Items.Add("ReserveAtPort")
        cbGAction.Items.Add("CancelReserveAtPort")
        cbGAction.Items.Add("ChangeServiceStatus")
        cbGAction.SelectedIndex = 0

        cbGroup.Items.Clear()
        cbGroup.Items.Add("Group-1")
        cbGroup.Items.Add("Group-2")
        cbGroup.SelectedIndex = 0

        cbGPname.Items.Clear()
        cbGPname.Items.Add("PARA00001")
        cbGPname.Items.Add("PARA00002")
        cbGPname.Items.Add("PARA00003")
        cbGPname.SelectedIndex = 0

        cbGPval.Items.Clear()
        cbGPval.Items.Add("PVAL00001")
        cbGPval.Items.Add("PVAL00002")
        cbGPval.Items.Add("PVAL00003")
        cbGPval.SelectedIndex = 0

        ' Both init handlers read the default selections just set. port_info becomes
        ' "ReserveAtPort" on port 1, and acc_info is rebuilt with mode 0 (Manual), replacing the
        ' object created above.
        btnInit_Click(sender, e)

        btnInitA_Click(sender, e)

    End Sub

    Private Sub formPort_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        port_info.Dispose()
        acc_info.Dispose()

        ' Clearing this slot and re-enabling the Port button lets the main form open a new port
        ' form for this equipment.
        formid.fPORT(eqid) = Nothing
        formid.fm.btnPort.Enabled = True
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub btnInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInit.Click
        Dim act As String
        Dim port As Integer

        ' The counter only drives the display. It is reset together with the request so the two
        ' stay in step.
        para_count = 0
        txtCount.Text = para_count.ToString

        act = cbAction.Text
        ' Maps the list index to a 1-based port number: "Port-1" at index 0 gives 1.
        port = cbPort.SelectedIndex + 1

        port_info.set_info(act, port)
        lstPara.Items.Clear()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim pname As String
        Dim pval As String

        ' Counts additions made since the last init, with no duplicate check, so adding the same
        ' name twice counts 2.
        para_count += 1
        txtCount.Text = para_count.ToString

        pname = cbPname.Text
        pval = cbPval.Text

        port_info.add_para(pname, pval)
        lstPara.Items.Add(pname)
    End Sub

    Private Sub btnSetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetAll.Click
        ' The 3 shown here is overwritten by the init call (back to 0), and the loop then raises
        ' it to 3 again.
        para_count = 3
        txtCount.Text = para_count.ToString

        btnInit_Click(sender, e)

        ' Pairs names and values by index, giving PARA00001 with PVAL00001 and so on. This relies
        ' on both combo boxes holding the same number of items.
        For j As Integer = 0 To cbPname.Items.Count - 1
            cbPname.SelectedIndex = j
            cbPval.SelectedIndex = j
            btnAdd_Click(sender, e)
        Next
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        ' Shows the request contents before it is sent.
        disp_port.disp_DshPortAction(port_info)

        Dim sname As New PrilavelS3F25Send(eqid, port_info)
        ' A fresh response object is made for each send, and the callback disposes it once it has
        ' been handled.
        rsp_info = New PrilavelPortActionRsp

        Dim ei As Integer = sname.send_s3f25(rsp_info, cback_s3f25, 315)
        OutLog(" s3f25_info.send_s3f25() ei = " + ei.ToString)

        ' Only the list box is cleared here; port_info is left unchanged.
        lstPara.Items.Clear()
    End Sub

    Private Shared Function callback_s3f25(ByVal eqid As Integer _
                                        , ByVal end_status As Integer _
                                        , ByRef rsp_info As ObdeLia.PrilavelPortActionRsp _
                                        , ByVal upara As UInt32) As Integer
        DshLog.log(" ! callback_s3f25() callback end_status = " + end_status.ToString + vbCrLf)

        ' Status 0 is the only case that displays the response. Disposal happens whatever the
        ' status.
        If end_status = 0 Then
            disp_port.disp_DshPortActionRsp(rsp_info)
        End If
        rsp_info.Dispose()
        Return 0
    End Function

    Private Sub btnInitA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInitA.Click
        Dim mode As Integer = cbAccess.SelectedIndex
        ' txtCountA must hold an integer text, otherwise Convert.ToInt32 throws before acc_info is
        ' rebuilt.
        Dim cnt As Integer = Convert.ToInt32(txtCountA.Text)

        ' Each init builds a new access request with the chosen mode index (0 Manual, 1 Auto).
        acc_info = New PrilavelPortAccess(eqid, mode)

        lstPort.Items.Clear()
    End Sub

    Private Sub btnAddPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddPort.Click
        ' Uses the same 1-based mapping as the action section.
        Dim port As Integer = cbPortA.SelectedIndex + 1
        acc_info.add_port(port)
        lstPort.Items.Add(cbPortA.Text)
    End Sub

    Private Sub btnAddAllPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAllPort.Click
        ' Writing "2" first makes sure the count conversion in the init handler succeeds.
        txtCountA.Text = "2"
        btnInitA_Click(sender, e)

        ' Adds Port-1 and Port-2 in order, so acc_info ends up holding ports 1 and 2.
        For i As Integer = 0 To 1
            cbPortA.SelectedIndex = i
            btnAddPort_Click(sender, e)
        Next
    End Sub

    Private Sub btnSendA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendA.Click
        disp_port.disp_DshPortAccess(acc_info)

        Dim sname As New PrilavelS3F27Send(eqid, acc_info)
        ' The response is a DshPortAccessRsp, unlike the PrilavelPortActionRsp used by the two
        ' action sends.
        rspacc_info = New DshPortAccessRsp

        Dim ei As Integer = sname.send_s3f27(rspacc_info, cback_s3f27, 327)
        OutLog(" s3f27_info.send_s3f27() ei = " + ei.ToString)

        lstPort.Items.Clear()
    End Sub

    Private Shared Function callback_s3f27(ByVal eqid As Integer _
                                        , ByVal end_status As Integer _
                                        , ByRef rsp_info As ObdeLia.DshPortAccessRsp _
                                        , ByVal upara As UInt32) As Integer
        DshLog.log(" ! send_s3f27() callback() end_status = " + end_status.ToString + vbCrLf)
        ' Follows the S3F25 callback pattern: the response is shown only on status 0 and disposed
        ' every time.
        If end_status = 0 Then
            disp_port.disp_DshPortAccessRsp(rsp_info)
        End If
        rsp_info.Dispose()
        Return 0
    End Function

    Private Sub btnGInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGInit.Click
        Dim act As String
        Dim group As String

        gpara_count = 0
        txtGCount.Text = gpara_count.ToString

        act = cbGAction.Text
        ' The group is passed as its text, for example "Group-1", while the single-port section
        ' converts its port to a number.
        group = cbGroup.Text

        gport_info.set_info(act, group)
        lstGPara.Items.Clear()
    End Sub

    Private Sub btnGAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGAdd.Click
        Dim pname As String
        Dim pval As String

        ' Tracks group additions independently of para_count.
        gpara_count += 1
        txtGCount.Text = gpara_count.ToString

        pname = cbGPname.Text
        pval = cbGPval.Text

        gport_info.add_para(pname, pval)
        lstGPara.Items.Add(pname)
    End Sub

    Private Sub btnGSetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGSetAll.Click
        ' Uses a local constant instead of reading the combo box count. After the loop,
        ' gpara_count is back to 3.
        Dim para_cnt As Integer = 3
        txtGCount.Text = para_cnt.ToString

        btnGInit_Click(sender, e)

        For j As Integer = 0 To para_cnt - 1
            cbGPname.SelectedIndex = j
            cbGPval.SelectedIndex = j
            btnGAdd_Click(sender, e)
        Next
    End Sub

    Private Sub btnGSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGSend.Click
        disp_port.disp_DshPortGroupAction(gport_info)

        Dim send As New PrilavelS3F23Send(eqid, gport_info)
        grsp_info = New PrilavelPortActionRsp

        ' Mode 0 sends asynchronously and the result arrives through callback_s3f23. Any other
        ' mode blocks in send_wait and shows the response here when it returns 0.
        If formMain.fm.get_send_mode() = 0 Then
            Dim ei As Integer = send.send_s3f23(grsp_info, cback_s3f23, 323)
            OutLog("  s3f23_info.send_s3f23() ei = " + ei.ToString)
        Else
            Dim ei As Integer = send.send_wait(grsp_info)
            OutLog("  S3F23 send_wait() ei = " + ei.ToString)
            If ei = 0 Then disp_port.disp_DshPortActionRsp(grsp_info)
        End If

        lstGPara.Items.Clear()
    End Sub

    Private Shared Function callback_s3f23(ByVal eqid As Integer _
                                        , ByVal end_status As Integer _
                                        , ByRef grsp_info As ObdeLia.PrilavelPortActionRsp _
                                        , ByVal upara As UInt32) As Integer
        DshLog.log("  ! callback_s3f23() callback end_status = " + end_status.ToString + vbCrLf)

        ' Same handling as the other callbacks: display on status 0, then dispose.
        If end_status = 0 Then
            disp_port.disp_DshPortActionRsp(grsp_info)
        End If
        grsp_info.Dispose()
        Return 0
    End Function
End Class
