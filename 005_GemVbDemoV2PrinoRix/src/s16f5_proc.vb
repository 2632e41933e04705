Imports ObdeLia

Class s16f5_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Decodes the PRJob command from smsg and always answers with one S16F6 that carries the
    ''' command's prjid, an ack and an error list built for that ack.
    ''' </summary>
    Public Shared Sub s16f5(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog(" S16F5 : PRJob Command Requeset")

        Dim i, ack, err_count, ret As Integer

        Dim prj_cmd As New DshPrjCmd()
        ack = 0
        err_count = 0

        ret = prj_cmd.decode(smsg)
        Dim s16f6_ack As DshS16Rsp
        If ret = 0 Then
            disp_prj_info.disp_DshPrjCmd(prj_cmd)
            ' The ack comes from the preset value for S16F5; any nonzero ack leaves err_count at
            ' 0, so the loop below adds no errors.
            ack = formAckSet.get_ack_data(formAckSet.ACK_S16F5)
            ' Ack 0 means rejected and adds two errors, codes 1 and 2.
            If ack = 0 Then
                err_count = 2
            End If
            s16f6_ack = New DshS16Rsp(prj_cmd.prjid, ack)
            ' With err_count 2, i runs 0 and 1, adding texts "err_text-0" and "err_text-1".
            For i = 0 To (err_count - 1)
                s16f6_ack.add_error(i + 1, "err_text-" & i.ToString())
            Next

        Else 'decode error
            OutLog(" !! S16F5 decode error")
            ack = 0
            err_count = 1
            ' A decode failure still answers ack 0 with one error, code 5.
            s16f6_ack = New DshS16Rsp(prj_cmd.prjid, ack)
            s16f6_ack.add_error(5, "decode error")
        End If

        ''reply
        Dim s16f6 As New PrilavelS16F6Response(eqid)
        ' Reusing trid pairs this reply with the request on both the success and decode-error
        ' paths.
        s16f6.response(trid, s16f6_ack)
    End Sub

End Class
