Imports ObdeLia

Class s3f35_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Decodes a reticle transfer job request and displays it. The acknowledge code is taken from
    ''' formAckSet entry 26, or set to 1 when decoding fails, and answered with S3F36.
    ''' </summary>
    Public Shared Sub s3f35(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        '--------------------------------------------------------

        OutLog(" S3F35 : Reticle Transfer Job Request")

        Dim defc As Integer

        Dim rinfo As New TS3F36_ERR_INFO
        Dim ainfo As New TS3F35_INFO
        defc = dsh_lib.DshDecodeS3F35(smsg, ainfo)
        If defc = 0 Then
            disp_s3f35_info(ainfo)
            rinfo.rpmack = 0

            rinfo.rpmack = formAckSet.get_ack_data(26)

        Else
            rinfo.rpmack = 1

        End If

        Dim buff(1033) As Byte
        Dim rmsg As New DshMessage
        dsh_lib.DshSetupMsgForSend(rmsg, 3, 36, 0, buff, buff.Length)
        dsh_lib.DshMakeS3F35Response(rinfo, rmsg, buff, buff.Length)
        dsh_lib.DshResponseSxFy(eqid, trid, rmsg, callback_def.cback_rsp)
        DshEngine.wait_rsp_sent(trid)
    End Sub

    Public Shared Sub disp_s3f35_info(ByRef info As TS3F35_INFO)
        disp_s3f35.disp_TS3F35_INFO(info)
    End Sub

End Class
