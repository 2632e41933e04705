Imports ObdeLia

Public Class formS2F49
    Private Const MAX_ID As Integer = 256
    Public eqid As Integer = 0
    Private carid_count As Integer
    Private carid_list(MAX_ID - 1) As String
    Private carname_list(MAX_ID - 1) As String
    Private rsp_info As PrilavelRCmdRsp
    Private cmd_info As PrilavelERCmd
    Private Shared cback_s2f49 As New PrilavelCallback.callback_s2f49(AddressOf callback_s2f49)

    Private Sub formS2F49_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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

    Private Sub formS2F49_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        formid.fS2F49(eqid) = Nothing
        formid.fm.btnS2F49.Enabled = True
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Close()
    End Sub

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
        cmd_info = New PrilavelERCmd()
        cmd_info.objspec = txtObjspec.Text
        cmd_info.cmd = cbCmd.Text
        cmd_info.add_para("CARRIERID", cbCarid.Text)
        cmd_info.add_para("PPNAME", cbPara.Text)

        Dim s2f49 As New PrilavelS2F49Send(eqid, cmd_info)
        disp_erc_info.disp_DshERCmd(cmd_info)

        rsp_info = New PrilavelRCmdRsp()
        Dim ei As Integer
        If formid.fm.get_send_mode() = 0 Then
            ei = s2f49.send_s2f49(rsp_info, cback_s2f49, 249)
            OutLog("  s2f49_info.send_s2f49() ei = " + ei.ToString)
        Else
            ei = s2f49.send_wait(rsp_info)
            OutLog("  S2F49 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                disp_rc_info.disp_DshRCmdRsp(rsp_info)
                rsp_info.Dispose()
            End If
        End If
        s2f49.Dispose()
        cmd_info.Dispose()
    End Sub

    Private Shared Function callback_s2f49(ByVal eqid As Integer, ByVal end_status As Integer, ByRef rspinfo As PrilavelRCmdRsp, ByVal upara As UInteger) As Integer
        DshLog.log("  ! s2f49_info.send_s2f49 end_status = " + end_status.ToString + vbCrLf)
        If end_status = 0 Then
            disp_rc_info.disp_DshRCmdRsp(rspinfo)
        End If
        rspinfo.Dispose()
        Return 0
    End Function
End Class
