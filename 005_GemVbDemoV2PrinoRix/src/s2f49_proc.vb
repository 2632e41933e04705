' Handles an enhanced remote command. PrilavelERCmd decodes it and the command is displayed. A
' PrilavelRCmdRsp is then sent back with the ack and, optionally, one ack per entry.
Imports ObdeLia

Class s2f49_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s2f49(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog(" S2F49 : Enhanced Remote Command Received")

        Dim ack, err_count, ret As Integer
        Dim erc_cmd As New PrilavelERCmd()
        ack = 0
        err_count = 0

        ret = erc_cmd.decode(smsg)

        Dim s2f50 As PrilavelRCmdRsp
        If ret = 0 Then
            disp_erc_info.disp_DshERCmd(erc_cmd)
            ack = formAckSet.get_ack_data(6)
            ' A non-zero ack from formAckSet.get_ack_data(6) adds one ack per decoded list entry,
            ' with codes 2, 3, 4 and so on.
            If ack <> 0 Then
                err_count = erc_cmd.count
            End If

            s2f50 = New PrilavelRCmdRsp(ack)
            If err_count > 0 Then
                For i As Integer = 0 To (err_count - 1)
                    Dim temp_name As String = "?????"
                    ' An entry with exactly one parameter is named after that parameter; any other
                    ' entry uses its cp_name. Either name replaces the starting value "?????".
                    If erc_cmd.list(i).count = 1 Then
                        If erc_cmd.count > i Then
                            temp_name = erc_cmd.list(i).para_list(0).name
                        End If
                        s2f50.add_ack(temp_name, i + 2)
                    Else
                        If erc_cmd.count > i Then
                            temp_name = erc_cmd.list(i).cp_name
                        End If
                        s2f50.add_ack(temp_name, i + 2)
                    End If
                Next
            End If
        Else ''decode error
            OutLog(" !! S2F49 decode error")
            ' A decode failure replies with ack 5 and no entry acks.
            ack = 5
            s2f50 = New PrilavelRCmdRsp(ack)
        End If

        '' reply
        Dim s2f50_response As New PrilavelS2F50Response(eqid)
        s2f50_response.response(trid, s2f50)
    End Sub

End Class
