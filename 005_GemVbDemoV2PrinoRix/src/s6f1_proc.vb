Imports ObdeLia

Class s6f1_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s6f1(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        Dim defc As Integer
        Dim ackc6 As Integer

        '--------------------------------------------------------
        '--------------------------------------------------------

        OutLog(" S6F1 : Trace Data")

        ' The trace object is built with eqid, and the same eqid is passed to the display routine.
        Dim trace_class As New DshTraceData(eqid)
        ackc6 = 0

        ' Trace data is only displayed. The S6F2 reply is always sent, with 0 after a good decode
        ' and 1 otherwise.
        defc = trace_class.decode(smsg)
        If (defc = 0) Then
            disp_trace_info.disp_DshTraceData(eqid, trace_class)
            ackc6 = 0
        Else

            OutLog(" !! S6F1 decode error")
            ackc6 = 1
        End If
        ' The code is logged before sending, so the log shows it on both paths.
        OutLog(" S6F2 ackc6 = " & ackc6.ToString)

        ' The reply goes to the caller's eqid under the caller's trid on both paths.
        Dim rmsg As New PrilavelS6F2Response(eqid)
        rmsg.response(trid, ackc6)



    End Sub

End Class
