Imports ObdeLia

Class s3f25_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    '--------------------------------------------------------

    Public Shared Sub s3f25(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)

        OutLog(" S3F25 : Port Action Received")

        Dim err_code As Integer = 0
        Dim ei As Integer
        Dim et As Integer = 0
        Dim ii As Integer

        Dim rinfo As New DshPortAction

        ' decode returns 0 on success. Any other value takes the Else branch, which replies with
        ' error code 5 and never shows the request.
        ei = rinfo.decode(smsg)
        If (ei = 0) Then
            disp_port.disp_DshPortAction(rinfo)

            ' The reply code is whatever formAckSet.get_ack_data(9) gives. Any nonzero value sets
            ' et to 1 so the reply also carries one error entry.
            err_code = formAckSet.get_ack_data(9)

            '-----------------------------------

            If (err_code <> 0) Then
                et = 1
            End If

            Dim rsp As New ObdeLia.PrilavelPortActionRsp(err_code)

            ' When et is 0 the loop adds no entries. When et is 1 it adds a single entry, code 3
            ' with the text ErrText-0.
            For ii = 0 To et - 1
                rsp.add_error(ii + 3, "ErrText-" & ii.ToString)
            Next

            ' Both branches send the reply through eqid and trid, so a response goes out whether
            ' or not decoding worked.
            Dim rmsg As New ObdeLia.PortActionResponder(eqid)
            ei = rmsg.response(trid, rsp)

        Else
            OutLog(" !! S3F25 decode error")
            err_code = 5
            et = 1
            Dim rsp As New ObdeLia.PrilavelPortActionRsp(err_code)
            ' The decode-failure reply carries exactly one error entry: code 3 with the text
            ' DecodeError.
            For ii = 0 To et - 1
                rsp.add_error(ii + 3, "DecodeError")
            Next

            Dim rmsg As New ObdeLia.PortActionResponder(eqid)
            ei = rmsg.response(trid, rsp)


        End If
    End Sub

End Class
