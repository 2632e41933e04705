' Handles an online request. Unlike the offline handler, it switches f_monitor to control state 1
' before reading the ack from formAckSet.get_ack_data(1), then sends that ack back.
Imports ObdeLia

Class s1f17_proc
    Public Shared Sub s1f17(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        DshLog.log(" S1F17 : Online Request" & vbLf)

        If class_wp_ope.f_monitor IsNot Nothing Then
            class_wp_ope.f_monitor.change_control(1)    'online
        End If

        Dim ack As Integer
        ack = formAckSet.get_ack_data(1)

        ''send reply
        Dim s1f18 As New PrilavelS1F18Response(eqid)
        s1f18.response(trid, ack)
        s1f18.Dispose()
    End Sub
End Class
