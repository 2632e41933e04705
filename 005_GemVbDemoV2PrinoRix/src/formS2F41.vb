Imports ObdeLia

Public Class formS2F41
    Private Const MAX_ID As Integer = 256
    ' eqpt id
    Public eqid As Integer = 0
    Private carid_count As Integer
    Private carid_list(MAX_ID - 1) As String
    Private carname_list(MAX_ID - 1) As String
    ' S2F41 message send class
    Private rsp_info As PrilavelRCmdRsp
    Private cmd_info As PrilavelRCmd
    ' callback
    Private Shared cback_s2f41 As New PrilavelCallback.callback_s2f41(AddressOf callback_s2f41)

    Private Sub formS2F41_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = 0
        Me.Left = formid.fm.Left + formid.fm.Width

        cbCmd.SelectedIndex = 0

        Dim carinfo As New DshCar(eqid)
        carid_count = carinfo.get_id_list(carid_list, carname_list, MAX_ID)
        cbCarid.Items.Clear()
        cbCarid.Text = "----"
        If carid_count > 0 Then
            For i As Integer = 0 To carid_count - 1
                cbCarid.Items.Add(carid_list(i))
            Next
            cbCarid.SelectedIndex = 0
        End If
        cbPara.SelectedIndex = 0
    End Sub

    Private Sub formS2F41_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        formid.fS2F41(eqid) = Nothing
        formid.fm.btnS2F41.Enabled = True
        class_form_info.reset_form_info(eqid, class_form_info.FX_S2F41)
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Close()
    End Sub

    ' log
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str)
        formid.fm.CrLf()
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        If carid_count < 1 Then
            MessageBox.Show("!! ｷｬﾘｱが登録されていません。", "No Carrier ID", _
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        ' command send setting
        setup_cmd_info()

        Dim s2f41 As New PrilavelS2F41Send(eqid, cmd_info)
        ' msg
        disp_rc_info.disp_DshRCmd(cmd_info)

        rsp_info = New PrilavelRCmdRsp()
        Dim ei As Integer
        If formid.fm.get_send_mode() = 0 Then
            ' thread send
            ei = s2f41.send_s2f41(rsp_info, cback_s2f41, 241)
            OutLog("  s2f41_info.sends2f41() ei = " + ei.ToString)
        Else
            ' single send with wait return
            ei = s2f41.send_wait(rsp_info)
            OutLog("  S2F41 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                disp_rc_info.disp_DshRCmdRsp(rsp_info)
                rsp_info.Dispose()
            End If
        End If
    End Sub

    Private Shared Function callback_s2f41(ByVal eqid As Integer, ByVal end_status As Integer, ByRef rspinfo As PrilavelRCmdRsp, ByVal upara As UInteger) As Integer
        DshLog.log("  ! s2f41_info.send_S2f41 end_status = " + end_status.ToString + vbCrLf)
        If end_status = 0 Then
            disp_rc_info.disp_DshRCmdRsp(rspinfo)
        End If
        rspinfo.Dispose()
        Return 0
    End Function

    Private Sub setup_cmd_info()
        Dim i As Integer = 0
        cmd_info = New PrilavelRCmd(eqid, cbCmd.Text)

        Dim str1 As String = cbCarid.Text
        cmd_info.add_para("CARRIERID", str1)
        i += 1
        cmd_info.add_para("PPNAME", cbPara.Text)
        i += 1

        cmd_info.add_para("LIST1", 0, 2, System.IntPtr.Zero)
        cmd_info.add_sub_para(i, "A12345")
        cmd_info.add_sub_para(i, "X12345")
    End Sub
End Class
