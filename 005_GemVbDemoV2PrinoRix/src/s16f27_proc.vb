' Handles a control command request. PrilavelCjCmd decodes it, the command is displayed, and a
' DshS16F27Rsp is sent back through PrilavelS16F28Response.
Imports ObdeLia

Class s16f27_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s16f27(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog(" S16F27 : Control Command Request")
        Dim ack, ret As Integer
        ack = 0

        Dim cj_cmd As New PrilavelCjCmd()

        ret = cj_cmd.decode(smsg)
        Dim s16f28 As DshS16F27Rsp
        If ret = 0 Then
            disp_cj_info.disp_DshCjCmd(cj_cmd)

            ' When formAckSet.get_ack_data(25) returns 0, error code 1 "errtext" is attached; any
            ' other value sends the ack alone. A decode failure sends ack 0 with error code 5.
            ack = formAckSet.get_ack_data(25)
            If ack = 0 Then
                s16f28 = New DshS16F27Rsp(ack, 1, "errtext")
            Else
                s16f28 = New DshS16F27Rsp(ack)
            End If

        Else
            OutLog(" !! S16F27 decode error")
            ack = 0
            s16f28 = New DshS16F27Rsp(ack, 5, "decode error")
        End If

        ''Reply
        Dim s16f28_rsp As New PrilavelS16F28Response(eqid)
        s16f28_rsp.response(trid, s16f28)
    End Sub

End Class
