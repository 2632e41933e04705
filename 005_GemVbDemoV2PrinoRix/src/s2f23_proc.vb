' Sets up a trace from a request. After decoding, the trace info is stored, the trace is enabled
' and displayed, and the ack is sent back.
Imports ObdeLia

Class s2f23_proc
    Public Shared Sub s2f23(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        DshLog.log(" S2F23 : Trace Condition Received***" & vbLf)
        Dim ack, ret As Integer

        ack = 0
        Dim tr As New PrilavelTrace(eqid)

        ret = tr.decode(smsg)
        ' Any non-negative decode result counts as success, while a negative result sends ack 1.
        If ret >= 0 Then
            tr.SetTraceInfo()
            tr.enable()
            disp_trace_info.disp_DshTrace(eqid, tr)
            ack = formAckSet.get_ack_data(2)
        Else
            ack = 1
        End If
        ''send reply
        Dim s2f24 As New PrilavelS2F24Response(eqid)
        s2f24.response(trid, ack)
    End Sub

End Class
