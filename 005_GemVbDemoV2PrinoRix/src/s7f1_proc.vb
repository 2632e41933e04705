Imports ObdeLia

Class s7f1_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s7f1(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        '--------------------------------------------------------

        OutLog(" S7F1 : Process Program Inquire")

        ' ackc7 starts at 0 and changes only when decoding fails.
        Dim ackc7 As Integer = 0
        Dim defc As Integer
        Dim rinfo As New DshPPI

        ' The inquiry is only displayed. S7F2 carries 0 after a good decode and 1 otherwise.
        defc = rinfo.decode(smsg)

        If defc = 0 Then
            disp_pp_info.disp_DshPPI(rinfo)
        Else
            ackc7 = 1
        End If

        ' The reply is built and sent on both paths with the caller's eqid and trid.
        Dim rmsg As New PrilavelS7F2Response(eqid)
        rmsg.response(trid, ackc7)
    End Sub

End Class
