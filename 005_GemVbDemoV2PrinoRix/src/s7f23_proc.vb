' Stores a received S7F23 formatted process program and replies with S7F24. On a successful decode
' the program is saved and displayed, and the acknowledge comes from formAckSet entry 13. On
' failure it is 1. Logging goes through formMain rather than DshLog.
Imports ObdeLia
'形式指定プロセスプログラム用reportClass

Class s7f23_proc

    Private Shared Sub OutLog(ByVal str As String)
        formMain.fm.OutLog(str & vbLf)
    End Sub

    Public Shared Sub s7f23(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)


        '--------------------------------------------------------

        OutLog(" S7F23 : Formatted Process Program Rcvd ")

        Dim fpp_class As New PrilavelFPP(eqid)

        Dim ackc7 As Integer
        Dim defc As Integer
        Dim ei As Integer


        ackc7 = 0
        defc = fpp_class.decode(smsg)

        If (defc = 0) Then

            ' The result of set() is only logged; a failed save does not change the acknowledge.
            ei = fpp_class.set()

            OutLog("  fpp_class.set() ei=" + ei.ToString)

            disp_fpp_info.disp_DshFPP(fpp_class)

            ackc7 = formAckSet.get_ack_data(13)
        Else
            ackc7 = 1
        End If

        Dim rmsg As New FormattedProgramAckResponse(eqid)
        rmsg.response(trid, ackc7)

    End Sub

End Class
