' Handles S14F11 delete requests for a control job. It decodes the request, deletes the job by its
' cjid, builds a ControlJobResponse whose ack comes from formAckSet, and replies with S14F12. Only
' when the ack is 0, a WP process exists and its state is 16 is a REQ_MSG_S14F11 notice passed on.
' The three objects created here are disposed at the end on every path.
Imports ObdeLia

Friend Class s14f11_proc

#Region "  Commom Func"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub
#End Region


#Region "  Encode, Decode"
    Public Shared Sub s14f11(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        OutLog("  S14F11 : Delete Object Request(Cj)")

        Dim req_class As ControlJob
        Dim rsp_obj As ControlJobResponse
        Dim result_class As DshS14F12Response
        Dim ei As Integer
        Dim err As Integer
        Dim err_cnt As Integer
        Dim i As Integer
        Dim pstate As Integer

        err = 0
        err_cnt = 0

        req_class = New ControlJob(eqid)
        rsp_obj = New ControlJobResponse
        result_class = New DshS14F12Response(eqid)

        ei = req_class.decode(smsg)
        If ei = 0 Then
            ' Deletion happens before the ack is chosen, so a non-zero ack from formAckSet does
            ' not prevent it.
            req_class.delete(req_class.cjid)

            '/*----------------------------------------*/
            '/*  Ack Set                               */
            '/*----------------------------------------*/
            err = formAckSet.get_ack_data(16)
            ' A non-zero ack from get_ack_data(16) makes the response carry five error entries;
            ' with ack 0 the loop below runs no times.
            If err <> 0 Then
                err_cnt = 5
            End If
            rsp_obj.init_set(req_class, err)

            For i = 0 To (err_cnt - 1)
                ' Error codes step by three: for i = 0 to 4 they are 1, 4, 7, 10 and 13, paired
                ' with texts errtext-0 to errtext-4.
                rsp_obj.add_error(i * 3 + 1, "errtext-" & i.ToString)
            Next
        Else
            OutLog("  !! S14F11 decode error")
            ' A decode failure forces ack 5; err_cnt is still 0 here, so no error entries are
            ' added.
            err = 5
            rsp_obj.init_set(req_class, err)
            For i = 0 To (err_cnt - 1)
                rsp_obj.add_error(i * 3 + 1, "errtext-" & i.ToString)
            Next
        End If

        result_class.response(trid, rsp_obj)

        '/*------------------------------------------*/
        '/*  WP Send                                 */
        '/*------------------------------------------*/
        If err = 0 Then
            If DshWpInfo.wp_proc IsNot Nothing Then
                pstate = DshWpInfo.get_proc_state()
                If pstate = 16 Then
                    ' MSG.SV_CJID_DEL
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S14F11, 0, 0, IntPtr.Zero, IntPtr.Zero)
                End If
            End If
        End If


        req_class.Dispose()
        rsp_obj.Dispose()
        result_class.Dispose()
    End Sub

#End Region


End Class
