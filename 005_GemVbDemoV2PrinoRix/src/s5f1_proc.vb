' Answers an S5F1 alarm report with S5F2. A decoded alarm is displayed and its text is copied into
' the monitor window when that window is open. The acknowledge is 0, or 1 when decoding fails;
' unlike the other handlers it does not read formAckSet.
Imports ObdeLia

Class s5f1_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s5f1(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        '--------------------------------------------------------

        OutLog("  S5F1 : Alarm Report")

        Dim defc As Integer
        Dim ackc5 As Integer = 0

        Dim alarm_class As New DshAlarm(eqid)
        defc = alarm_class.decode(smsg)
        If defc = 0 Then
            disp_alarm.disp_S5F1(alarm_class)
            If class_wp_ope.f_monitor IsNot Nothing Then
                class_wp_ope.f_monitor.txtAlarm.Text = alarm_class.altx
            End If

        Else

            OutLog("  !! s5f1 decode error")
            ackc5 = 1
        End If

        Dim rmsg As New PrilavelS5F2Response(eqid)

        rmsg.response(trid, ackc5)

        alarm_class.Dispose()
        rmsg.Dispose()
    End Sub

End Class
