Imports ObdeLia

Class s6f11_proc
    Private Shared tiack As Integer
    Private Shared cback_s2f31 As New PrilavelCallback.callback_s2f31(AddressOf callback_s2f31)

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s6f11(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        Dim ceack As Integer = 0
        Dim cp_ack As Integer = 0
        Dim rsp As New PrilavelS6F12Response(eqid)
        Dim data As New PrilavelCeContent(eqid)
        If data.decode(smsg) = 0 Then
            If formid.fm.get_ce_disp_mode() = 1 Then
                disp_ce_info.disp_DshCeContent(eqid, data)
            Else
                Dim ce As New DshCE(eqid, data.ceid)
                OutLog("S6F11 received ceid=" & data.ceid.ToString & " name = " & ce.name)
                ce.Dispose()
            End If
        Else
            OutLog("  !! S6F11 decode error")
            ceack = 1
        End If
        If data.ceid = 2 Then
            send_s2f31(eqid)
        End If
        rsp.response(trid, ceack)
        cp_ack = CE_proc.S6F11_Process(eqid, data)
        If cp_ack <> 0 Then
            DshWpInfo.send_wp_msg(cp_ack, DshWpInfo.REQ_MSG_S6F11, 0, 0, IntPtr.Zero, IntPtr.Zero)
        End If
        data.Dispose()
        rsp.Dispose()
    End Sub

    Private Shared Sub send_s2f31(ByVal eqid As Integer)
        Dim now As DateTime = DateTime.Now
        Dim dt As String = now.ToString("yyyyMMddHHmmss") & (now.Millisecond \ 10).ToString("d2")
        Dim s2f31 As New PrilavelS2F31Send(eqid, dt)
        s2f31.send_s2f31(tiack, cback_s2f31, 231)
    End Sub

    Private Shared Function callback_s2f31(ByVal eqid As Integer, ByVal end_status As Integer, ByRef tiack As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! GemSendS2F31Callback() end_status = " & end_status.ToString & vbCrLf)
        DshLog.log("    tiack = " & tiack.ToString & vbCrLf)
        Return 0
    End Function
End Class
