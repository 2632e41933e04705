' Handles S14F9 create requests for a control job. It decodes the request, registers it through
' set(), takes the ack from formAckSet, and replies with S14F10. When the ack is 0 and a WP
' process exists, state 10 writes the new cjid to status variable 8229, records it in DshWpInfo
' and sends REQ_MSG_S14F9. Any other state only displays the job. The result of set() is logged
' but does not change the ack.
Imports ObdeLia

Friend Class s14f9_proc
#Region "  Commom Func"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub
#End Region


#Region "  Encode, Decode"
    Public Shared Sub s14f9(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        OutLog("  S14F9 : Create Object Request(Cj)")

        Dim req_class As ControlJob
        Dim rsp_obj As ControlJobResponse
        Dim result_class As DshS14F10Response
        Dim ei As Integer
        Dim err As Integer
        Dim err_cnt As Integer
        Dim i As Integer
        Dim pstate As Integer

        err = 0
        err_cnt = 0

        req_class = New ControlJob(eqid)
        rsp_obj = New ControlJobResponse
        result_class = New DshS14F10Response(eqid)

        ei = req_class.decode(smsg)
        OutLog("  S14F9 decode() ei=" & ei.ToString())
        If ei = 0 Then
            ei = req_class.set()
            OutLog("  S14F9 req_class.set() = " & ei.ToString())

            '/*----------------------------------------*/
            '/*  Ack Set                               */
            '/*----------------------------------------*/
            err = formAckSet.get_ack_data(16)
            ' A non-zero ack adds five error entries with codes 1, 4, 7, 10 and 13 (i * 3 + 1) and
            ' texts errtext-0 to errtext-4.
            If err <> 0 Then
                err_cnt = 5
            End If
            rsp_obj.init_set(req_class, err)

            For i = 0 To (err_cnt - 1)
                rsp_obj.add_error(i * 3 + 1, "errtext-" & i.ToString)
            Next
        Else
            OutLog("  !! S14F9 decode error")
            ' Decode failure gives ack 5 with err_cnt still 0, so the response carries no error
            ' entries.
            err = 5

            rsp_obj.init_set(req_class, err)
            For i = 0 To (err_cnt - 1)
                rsp_obj.add_error(i * 3 + 1, "errtext-" & i.ToString)
            Next
        End If
        ' The reply goes out before any WP step, so the host's answer does not depend on the WP
        ' process state.
        result_class.response(trid, rsp_obj)

        '/*------------------------------------------*/
        '/*  WP Send                                 */
        '/*------------------------------------------*/
        If err = 0 Then
            If DshWpInfo.wp_proc IsNot Nothing Then
                pstate = DshWpInfo.get_proc_state()
                If pstate = 10 Then
                    ' MSG.SV_CJID_CRE
                    Dim GSV = New ObdeLia.DshSV(eqid, 8229UI)
                    ' The cjid is recorded in order: status variable, the v_cjid field, then
                    ' set_cjid, all before the WP notice is sent.
                    ei = GSV.set_value(req_class.cjid)
                    DshWpInfo.v_cjid = req_class.cjid
                    DshWpInfo.set_cjid(req_class.cjid)

                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S14F9, 0, 0, IntPtr.Zero, IntPtr.Zero)

                Else
                    '/*----------------------------------------*/
                    '/*  Data Disp.                            */
                    '/*----------------------------------------*/
                    disp_cj_info.disp_DshCj(eqid, req_class)
                End If
            End If

        End If

        ' All three objects were created before decoding, so they are disposed on every path,
        ' including decode failure.
        req_class.Dispose()
        rsp_obj.Dispose()
        result_class.Dispose()
    End Sub

#End Region

End Class
