' Redefines spooling from a request. PrilavelSpoolList decodes the streams and their functions,
' and DshSpool replaces each stream's function set. A DshSpoolRsp built from
' formAckSet.get_ack_data(4) is sent back. The spool, list and response objects are disposed after
' the reply.
Imports ObdeLia

Class s2f43_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s2f43(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog("  S2F43 Reset Stream and Function(Spooling)")

        Dim ret As Integer
        Dim spool As New DshSpool(eqid)
        Dim list As New PrilavelSpoolList()
        Dim s As Integer

        Dim s2f44 As DshSpoolRsp
        Dim ack As Integer = 0

        ret = list.decode(smsg)
        If ret = 0 Then
            For i As Integer = 0 To (list.count - 1)
                s = list.list(i).stream
                OutLog(" s2f43() s=" & s.ToString())
                ' Clearing first makes the decoded functions replace the stream's previous set
                ' rather than add to it. SetSpoolInfo then applies the result for that stream.
                spool.clear_stream(s)
                For j As Integer = 0 To (list.list(i).count - 1)
                    spool.add_func(s, list.list(i).func_list(j))
                Next
                spool.SetSpoolInfo(s)
            Next

            ''-- Rsp1-sub1 define spool stream & function
            disp_spool.disp_DshSpool(spool)


            ''-- S2F44 ack --''
            ack = formAckSet.get_ack_data(4)
            s2f44 = New DshSpoolRsp(ack)
            If ack <> 0 Then
                '-- build error rsp1-sub2
                Dim rsp_unit As New PrilavelSpoolRspUnit()
                ' One unit is reused for all streams and added once. As a result, its stream field
                ' ends up holding the last entry's stream, while functions from every entry
                ' accumulate in it.
                rsp_unit.strack = 1
                For i As Integer = 0 To (list.count - 1)
                    rsp_unit.stream = list.list(i).stream
                    ' An entry that has a count but no function array gets a zero-filled array of
                    ' that size, so the loop below does not read Nothing.
                    If list.list(i).count > 0 AndAlso list.list(i).func_list Is Nothing Then
                        ReDim list.list(i).func_list(list.list(i).count - 1)
                    End If

                    For j As Integer = 0 To (list.list(i).count - 1)
                        rsp_unit.add_func(list.list(i).func_list(j))
                    Next
                Next
                s2f44.add(rsp_unit)
            End If
        Else 'decode_s2 error
            ' A decode failure replies with ack 1 and no units.
            ack = 1
            s2f44 = New DshSpoolRsp(ack)
            If ret = 0 Then
                ret = formAckSet.get_ack_data(4)
            Else
                ret = 1
            End If
        End If

        Dim s2f44_res As New PrilavelS2F44Response(eqid)
        s2f44_res.response(trid, s2f44)

        spool.Dispose()
        list.Dispose()
        s2f44.Dispose()
        s2f44_res.Dispose()
    End Sub

End Class
