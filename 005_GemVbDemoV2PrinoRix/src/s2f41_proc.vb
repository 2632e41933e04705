Imports ObdeLia

Class s2f41_proc
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s2f41(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog(" S2F41 : Remote Host Command Received")
        Dim ack As Integer = 0
        Dim err_count As Integer = 0
        Dim cmdinfo As New PrilavelRCmd()
        If cmdinfo.decode(smsg) >= 0 Then
            disp_rc_info.disp_DshRCmd(cmdinfo)
            ack = formAckSet.get_ack_data(3)
            If ack <> 0 Then
                err_count = 3
            End If
        Else
            OutLog("  !! S2F41 decode error")
            ack = 1
        End If
        Dim rsp As New PrilavelRCmdRsp(ack)
        For i As Integer = 0 To err_count - 1
            Dim str As String = "?????"
            OutLog(" s2f41 count=" & cmdinfo.count.ToString)
            If cmdinfo.count > i Then
                str = cmdinfo.list(i).name
            End If
            rsp.add_ack(str, i + 1)
        Next
        Dim s2f42 As New PrilavelS2F42Response(eqid)
        s2f42.response(trid, rsp)
        cmdinfo.Dispose()
        rsp.Dispose()
        s2f42.Dispose()
    End Sub
End Class
