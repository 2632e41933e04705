Imports ObdeLia

Class s2f45_proc

    ''' <summary>
    ''' Appends a line feed to each message before it reaches DshLog.log.
    ''' </summary>
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Decodes the limit list for eqid, applies each entry only when the preset ack is 0, then
    ''' replies S2F46 carrying vlaack.
    ''' </summary>
    Public Shared Sub s2f45(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog("  S2F45 : Define Variable Limit Attributes")
        Dim list As New PrilavelLimitList()
        Dim sdata As New PrilavelLimitRspList()
        If list.decode(eqid, smsg) = 0 Then
            disp_limit_info.disp_DshLimitList(list)
            sdata.vlaack = formAckSet.get_ack_data(formAckSet.ACK_S2F45)
            If sdata.vlaack = 0 Then
                ' Each set() result is only logged, so a nonzero ei from an entry leaves vlaack at
                ' 0 in the reply.
                For i As Integer = 0 To list.count - 1
                    Dim ei As Integer = list.list(i).set()
                    OutLog("  vid = " & list.list(i).vid.ToString & " set() ei = " & ei.ToString)
                Next
            End If
        Else
            OutLog("  !! S2F45 decode error")
            ' On a decode failure no entries are applied and the reply reports 1.
            sdata.vlaack = 1
        End If
        Dim rsp As New PrilavelS2F46Response(eqid)
        rsp.response(trid, sdata)
        ' Disposal follows the reply, because the response still reads sdata.
        list.Dispose()
        sdata.Dispose()
        rsp.Dispose()
    End Sub

End Class
