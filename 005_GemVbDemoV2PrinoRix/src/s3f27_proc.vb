' Answers an S3F27 port access change with S3F28. A decoded request is displayed and acknowledged
' with formAckSet entry 10. When that code is 0 and the monitor window is open, the new access
' mode is posted to it. A decode failure gives code 5 and one error entry for port 0.
Imports ObdeLia

Class s3f27_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    '--------------------------------------------------------

    Public Shared Sub s3f27(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)

        OutLog(" S3F27 : Port  Access Change  Received")

        Dim err_code As Integer = 0
        Dim ei As Integer
        Dim et As Integer = 0
        Dim ii As Integer

        Dim rinfo As New PrilavelPortAccess

        ei = rinfo.decode(smsg)
        If (ei = 0) Then
            disp_port.disp_DshPortAccess(rinfo)

            err_code = formAckSet.get_ack_data(10)

            '-----------------------------------

            If (err_code <> 0) Then
                et = 1
            End If

            ' The access mode reaches the monitor only on a positive acknowledge; a rejected
            ' request leaves the window unchanged.
            If (err_code = 0) Then
                If class_wp_ope.f_monitor IsNot Nothing Then
                    WinAPI.SendMessage(class_wp_ope.f_monitor.Handle, wm_msg.WM_access, rinfo.mode, 0)
                End If

            End If


            Dim rsp As New ObdeLia.DshPortAccessRsp(err_code, et)
            Dim i As Integer

            For ii = 0 To et - 1
                i = 0
                ' Each error entry takes the port at the same position in the request, or 0 when
                ' the request lists fewer ports. For example, a request listing no ports gives
                ' port 0 with code 3.
                If ii < rinfo.count Then
                    i = rinfo.port_list(ii)
                End If

                rsp.add_error(i, ii + 3, "ErrText-" & ii.ToString)
            Next

            Dim rmsg As New ObdeLia.PortAccessResponder(eqid)
            ei = rmsg.response(trid, rsp)

            rinfo.Dispose()
            rsp.Dispose()
            rmsg.Dispose()
        Else
            OutLog(" !! S3F27 decode error")
            err_code = 5
            et = 1

            Dim rsp As New ObdeLia.DshPortAccessRsp(err_code, et)

            For ii = 0 To et - 1
                rsp.add_error(0, ii + 3, "DecodeError")

            Next

            Dim rmsg As New ObdeLia.PortAccessResponder(eqid)
            ei = rmsg.response(trid, rsp)

            rinfo.Dispose()
            rsp.Dispose()
            rmsg.Dispose()
        End If
    End Sub

End Class
