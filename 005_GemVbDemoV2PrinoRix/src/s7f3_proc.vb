' Stores a received S7F3 process program and replies with S7F4. On a successful decode the program
' is saved and displayed, and the acknowledge comes from formAckSet entry 12. A decode failure
' gives 1.
Imports ObdeLia

Class s7f3_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s7f3(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)


        '--------------------------------------------------------

        OutLog(" S7F3 : Process Program Rcvd ")

        Dim pp_class As New ProcessProgram(eqid)

        Dim ackc7 As Integer
        Dim defc As Integer
        Dim ei As Integer


        ackc7 = 0
        defc = pp_class.decode(smsg)

        If (defc = 0) Then

            ' The result of set() is only logged and does not affect ackc7.
            ei = pp_class.set()

            OutLog(" pp_class.set() ei=" + ei.ToString)

            disp_pp_info.disp_DshPP(pp_class)


            ackc7 = formAckSet.get_ack_data(12)
        Else
            ackc7 = 1
        End If

        Dim rmsg As New PrilavelS7F4Response(eqid)

        rmsg.response(trid, ackc7)

    End Sub

End Class
