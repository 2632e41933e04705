Imports ObdeLia

''' <summary>
''' S7F25 : formatted process program request
''' </summary>
Class s7f25_proc
    Private Shared Sub OutLog(ByVal str As String)
        formid.fm.OutLog(str & vbLf)
    End Sub

    Public Shared Sub s7f25(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog(" S7F25 : Formatted Process Program Rcvd ")
        Dim fpp As New PrilavelFPP()
        If fpp.decode_S7F25(smsg) = 0 Then
            OutLog("----- S7F25 Information -----")
            OutLog("    fppid   = " & fpp.fppid)
            fpp.get(fpp.fppid)
        Else
            OutLog("  decode_S7F25() error")
        End If
        Dim rsp As New FormattedProgramResponse()
        rsp.response(trid, fpp.fppid)
        fpp.Dispose()
    End Sub
End Class
