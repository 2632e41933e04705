Imports ObdeLia

Public Class formPP
    Private Shared ackc7 As Integer = 0
    Private Const MAX_ID As Integer = 256
    Public eqid As Integer
    Private fm As formMain
    Private id_list(MAX_ID - 1) As String
    Private name_list(MAX_ID - 1) As String
    Private id_count As Integer
    Private pp_class As ProcessProgram
    Private str_list As New PrilavelStrList()

    Private Shared cback_s7f1 As New PrilavelCallback.callback_s7f1(AddressOf callback_S7F1)
    Private Shared cback_s7f3 As New PrilavelCallback.callback_s7f3(AddressOf callback_S7F3)
    Private Shared cback_s7f5 As New PrilavelCallback.callback_s7f5(AddressOf callback_S7F5)
    Private Shared cback_s7f17 As New PrilavelCallback.callback_s7f17(AddressOf callback_S7F17)
    Private Shared cback_s7f19 As New PrilavelCallback.callback_s7f19(AddressOf callback_S7F19)
    Private Shared dummy As Integer = 0
    Private Shared cback_s7f27 As New PrilavelCallback.callback_s7f27(AddressOf callback_S7F27)
    Private Shared ppgnt As Integer = 0
    Private Shared cback_s7f29 As New PrilavelCallback.callback_s7f29(AddressOf callback_S7F29)

    Private Sub formPP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fm = formid.fm
        Me.Top = 0
        Me.Left = fm.Left + fm.Width
        If fm.ck_equip() Then
            btnSendS7F19.Enabled = False
            gbS7F17.Enabled = False
        Else
            labS7F27.Enabled = False
            labS7F29.Enabled = False
            btnSendS7F27.Enabled = False
            btnSendS7F29.Enabled = False
        End If
        pp_class = New ProcessProgram(eqid)
        setup_list()
        lstId.Items.Clear()
    End Sub

    Private Sub formPP_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        formid.fPP(eqid) = Nothing
        fm.btnPp.Enabled = True
        pp_class.Dispose()
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub setup_list()
        id_count = pp_class.get_id_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        cbId.Text = "----"
        If id_count > 0 Then
            For i As Integer = 0 To id_count - 1
                cbId.Items.Add(id_list(i))
            Next
            cbId.SelectedIndex = 0
        End If
    End Sub

    Private Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    Private Function get_id() As String
        If id_count = 0 Then
            OutLog("  !! no PPID")
            Return ""
        End If
        Return cbId.Text
    End Function

    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        setup_list()
        OutLog("----- PPID list -----")
        OutLog("    count = " + id_count.ToString)
        For i As Integer = 0 To id_count - 1
            OutLog("      " + i.ToString + ". " + id_list(i))
        Next
        OutLog("")
    End Sub

    Private Sub btnAlloc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlloc.Click
        Dim str As String = ""
        Dim ei As Integer = dlg_id.DlgBox("Allocate PPID ", "AllocateするRCPIDを入力してください。", "PPID001", str)
        If ei = 0 Then
            ei = pp_class.alloc_id(str)
            OutLog("  pp_class.alloc_id() ei = " + ei.ToString)
            setup_list()
            For i As Integer = 0 To id_count - 1
                If id_list(i) = str Then
                    cbId.SelectedIndex = i
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub btnSetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetInfo.Click
        Dim id As String = get_id()
        If id = "" Then Return
        ' The selected ID is loaded first, so set() stores it together with the typed body.
        If pp_class.get(id) < 0 Then
            OutLog("  ?? " + id + " not found")
            Return
        End If
        pp_class.ppbody = txtPpbody.Text
        Dim ei As Integer = pp_class.set()
        OutLog("  pp_class.set()  ei=" + ei.ToString)
        disp_pp_info.disp_DshPP(pp_class)
    End Sub

    Private Sub btnGetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetInfo.Click
        Dim id As String = get_id()
        If id = "" Then Return
        Dim ei As Integer = pp_class.get(id)
        OutLog("  pp_class.get() ei = " + ei.ToString)
        If ei = 0 Then
            disp_pp_info.disp_DshPP(pp_class)
        End If
    End Sub

    Private Sub btnDelIno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelIno.Click
        Dim id As String = get_id()
        If id = "" Then Return
        Dim ei As Integer = pp_class.delete(id)
        OutLog("  pp_class.delete() ei = " + ei.ToString)
        setup_list()
    End Sub

    Private Sub btnSetState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetState.Click
        Dim id As String = get_id()
        If id = "" Then Return
        pp_class.state = Convert.ToInt32(txtState.Text)
    End Sub

    Private Sub btnGetState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetState.Click
        Dim id As String = get_id()
        If id = "" Then Return
        Dim state As Integer = pp_class.state
        OutLog("                    state = " + state.ToString)
    End Sub

    Private Sub btnSendS7F1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendS7F1.Click
        Dim id As String = get_id()
        If id = "" Then Return
        Dim length As UInteger = Convert.ToUInt32(txtLength.Text)
        Dim s7f1_class As New PrilavelS7F1Send(eqid)
        Dim ei As Integer
        If fm.get_send_mode() = 0 Then
            ei = s7f1_class.send(id, length, ackc7, cback_s7f1, 701)
            OutLog("  s7f1_class.send() ei = " + ei.ToString)
        Else
            ei = s7f1_class.send_wait(id, length, ackc7)
            OutLog("  S7F1 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                OutLog("    ackc7 = " + ackc7.ToString)
            End If
        End If
    End Sub

    Private Shared Function callback_S7F1(ByVal eqid As Integer, ByVal end_status As Integer, ByRef ackc7 As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send s7f1 Callback() end_status = " + end_status.ToString + vbLf)
        If end_status = 0 Then
            DshLog.log("     ackc7 = " + ackc7.ToString + vbLf)
        End If
        Return 0
    End Function

    Private Sub btnSendS7F3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendS7F3.Click
        Dim id As String = get_id()
        If id = "" Then Return
        If pp_class.get(id) < 0 Then
            OutLog("  ?? " + id + " not found")
            Return
        End If
        Dim s7f3_class As New PrilavelS7F3Send(eqid, pp_class)
        Dim ei As Integer
        If fm.get_send_mode() = 0 Then
            ei = s7f3_class.send(ackc7, cback_s7f3, 703)
            OutLog("  s7f3_class.send() ei = " + ei.ToString)
        Else
            ei = s7f3_class.send_wait(ackc7)
            OutLog("  S7F3 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                OutLog("    ackc7 = " + ackc7.ToString)
            End If
        End If
    End Sub

    Private Shared Function callback_S7F3(ByVal eqid As Integer, ByVal end_status As Integer, ByRef ackc7 As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send s7f3 Callback() end_status = " + end_status.ToString + vbLf)
        If end_status = 0 Then
            DshLog.log("     ackc7 = " + ackc7.ToString + vbLf)
        End If
        Return 0
    End Function

    Private Sub btnSendS7F5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendS7F5.Click
        Dim id As String = get_id()
        If id = "" Then Return
        Dim s7f5_class As New PrilavelS7F5Send(eqid, id)
        Dim ei As Integer
        If fm.get_send_mode() = 0 Then
            ei = s7f5_class.send(id, pp_class, cback_s7f5, 705)
            OutLog("  s7f5_class.send() ei = " + ei.ToString)
        Else
            ei = s7f5_class.send_wait(pp_class)
            OutLog("  S7F5 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                disp_pp_info.disp_DshPP(pp_class)
            End If
        End If
    End Sub

    Private Shared Function callback_S7F5(ByVal eqid As Integer, ByVal end_status As Integer, ByRef info As ProcessProgram, ByVal upara As UInteger) As Integer
        DshLog.log("  ! s7f5_send callback() end_status = " + end_status.ToString + vbLf)
        If end_status = 0 Then
            disp_pp_info.disp_DshPP(info)
        End If
        Return 0
    End Function

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        lstId.Items.Clear()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim id As String = get_id()
        If id = "" Then Return
        lstId.Items.Add(id)
    End Sub

    Private Sub btnSendS7F17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendS7F17.Click
        Dim s7f17_class As New PrilavelS7F17Send(eqid)
        Dim count As Integer = lstId.Items.Count
        For i As Integer = 0 To count - 1
            s7f17_class.add_ppid(lstId.Items(i).ToString)
        Next
        Dim ei As Integer
        If fm.get_send_mode() = 0 Then
            ei = s7f17_class.send(ackc7, cback_s7f17, 717)
            OutLog("  s3f17_class.send() ei = " + ei.ToString)
        Else
            ei = s7f17_class.send_wait(ackc7)
            OutLog("  S7F17 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                OutLog("    ackc7 = " + ackc7.ToString)
            End If
        End If
    End Sub

    Private Shared Function callback_S7F17(ByVal eqid As Integer, ByVal end_status As Integer, ByRef ackc7 As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send s7f17 Callback() end_status = " + end_status.ToString + vbLf)
        If end_status = 0 Then
            DshLog.log("     ackc7 = " + ackc7.ToString + vbLf)
        End If
        Return 0
    End Function

    Private Sub btnSendS7F19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendS7F19.Click
        Dim s7f19_class As New PrilavelS7F19Send(eqid)
        Dim ei As Integer
        If fm.get_send_mode() = 0 Then
            ei = s7f19_class.send(str_list, cback_s7f19, 719)
            OutLog("  s7f19_class.send() ei = " + ei.ToString)
        Else
            ei = s7f19_class.send_wait(str_list)
            OutLog("  S7F19 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                disp_pp_info.disp_DshStrList(str_list)
            End If
        End If
    End Sub

    Private Shared Function callback_S7F19(ByVal eqid As Integer, ByVal end_status As Integer, ByRef info As PrilavelStrList, ByVal upara As UInteger) As Integer
        DshLog.log("  ! s7f19_send callback() end_status = " + end_status.ToString + vbLf)
        If end_status = 0 Then
            disp_pp_info.disp_DshStrList(info)
        End If
        Return 0
    End Function

    Private Sub btnSendS7F27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendS7F27.Click
        Dim id As String = get_id()
        If id = "" Then Return
        Dim pvs As New PrilavelPVSList(id)
        For i As Integer = 0 To 2
            pvs.add(i, i + 1, i.ToString)
        Next
        Dim s7f27_class As New PrilavelS7F27Send(eqid)
        Dim ei As Integer
        If fm.get_send_mode() = 0 Then
            ei = s7f27_class.send(pvs, dummy, cback_s7f27, 727)
            OutLog("  s7f27_class.send() ei = " + ei.ToString)
        Else
            ei = s7f27_class.send_wait(pvs)
            OutLog("  S7F27 send_wait() ei = " + ei.ToString)
        End If
    End Sub

    Private Shared Function callback_S7F27(ByVal eqid As Integer, ByVal end_status As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send s7f27 Callback() end_status = " + end_status.ToString + vbLf)
        Return 0
    End Function

    Private Sub btnSendS7F29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendS7F29.Click
        Dim length As UInteger = Convert.ToUInt32(txtLength.Text)
        Dim s7f29_class As New PrilavelS7F29Send(eqid)
        Dim ei As Integer
        If fm.get_send_mode() = 0 Then
            ei = s7f29_class.send(length, ppgnt, cback_s7f29, 729)
            OutLog("  s7f29_class.send() ei = " + ei.ToString)
        Else
            ei = s7f29_class.send_wait(length, ppgnt)
            OutLog("  S7F29 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                OutLog("    ppgnt = " + ppgnt.ToString)
            End If
        End If
    End Sub

    Private Shared Function callback_S7F29(ByVal eqid As Integer, ByVal end_status As Integer, ByRef ppgnt As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send s7f29 Callback() end_status = " + end_status.ToString + vbLf)
        If end_status = 0 Then
            DshLog.log("     ppgnt = " + ppgnt.ToString + vbLf)
        End If
        Return 0
    End Function
End Class
