' Answers an S3F23 port group action with S3F24. A decoded request is displayed and acknowledged
' with the code configured in formAckSet entry 8. A decode failure gives code 5. Any nonzero code
' adds one error entry.
Imports ObdeLia

Class s3f23_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    '--------------------------------------------------------

    Public Shared Sub s3f23(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)


        OutLog(" S3F23 : Port Group Action Received")

        Dim err_code As Integer = 0
        Dim ei As Integer
        Dim et As Integer = 0

        Dim rinfo As New DshPortGroupAction

        ei = rinfo.decode(smsg)
        If (ei = 0) Then
            disp_port.disp_DshPortGroupAction(rinfo)

            err_code = formAckSet.get_ack_data(8)

            '-----------------------------------

            If (err_code <> 0) Then
                et = 1
            End If

        Else
            OutLog(" !! S3F23 decode error")
            err_code = 5
            et = 1
        End If

        Dim rsp As New ObdeLia.PrilavelPortActionRsp(err_code)
        Dim ii As Integer

        ' et is 0 or 1 here, so at most one entry is added, with code 3 and text "ErrText-0".
        For ii = 0 To et - 1
            rsp.add_error(ii + 3, "ErrText-" & ii.ToString)
        Next

        Dim rmsg As New ObdeLia.PrilavelS3F24Response(eqid)
        ei = rmsg.response(trid, rsp)

    End Sub

End Class
