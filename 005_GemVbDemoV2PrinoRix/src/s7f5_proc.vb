Imports ObdeLia

''' <summary>
''' S7F5 : process program request
''' </summary>
Class s7f5_proc
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s7f5(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog(" S7F5 : Process Program Rcvd ")
        Dim pp As New ProcessProgram()
        If pp.decode_S7F5(smsg) = 0 Then
            OutLog("----- S7F5 Information -----")
            OutLog("    ppid   = " & pp.ppid)
            pp.get(pp.ppid)
        Else
            OutLog("  decode_S7F5() error")
        End If
        Dim rsp As New PrilavelS7F6Response(eqid)
        rsp.response(trid, pp.ppid, pp.ppbody)
        pp.Dispose()
    End Sub
End Class
