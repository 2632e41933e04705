' Handles an offline request. The ack is read from formAckSet.get_ack_data(0) first. Then
' f_monitor, when it exists, is switched to control state 0, and the ack is sent back.
Imports ObdeLia

Class s1f15_proc
    Public Shared Sub s1f15(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        DshLog.log(" S1F15 : Offline Request" & vbLf)

        Dim ack As Integer
        ack = formAckSet.get_ack_data(0)

        If class_wp_ope.f_monitor IsNot Nothing Then
            class_wp_ope.f_monitor.change_control(0)    'offline
        End If

        ''send reply
        Dim s1f16 As New PrilavelS1F16Response(eqid)
        s1f16.response(trid, ack)
        s1f16.Dispose()
    End Sub
End Class
