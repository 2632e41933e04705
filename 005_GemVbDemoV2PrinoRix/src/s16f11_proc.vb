' Creates a process job from a request. DshPrj decodes the job and stores it through set(), and a
' DshS16Rsp carrying the job id is sent back. When the ack is 1, a follow-up message may go to
' DshWpInfo. The job and response objects are disposed only after both the reply and that
' callback.
Imports ObdeLia

Class s16f11_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s16f11(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog("  S16F11 : PRJob Create")
        Dim i, ack, err_count, ret As Integer
        Dim proc_state As Integer

        Dim prj As New DshPrj(eqid)

        err_count = 0
        ack = 0

        ret = prj.decode(smsg)
        Dim s16f12 As DshS16Rsp
        If ret = 0 Then
            disp_prj_info.disp_DshPrj(prj)
            ret = prj.set()

            ' The ack is read from formAckSet.get_ack_data(22) only when set() succeeds. If that
            ' ack is 0, three errors are added with codes 3, 4 and 5.
            If ret = 0 Then
                ack = formAckSet.get_ack_data(22)
            Else
                ack = 0
            End If

            If ack = 0 Then
                err_count = 3
            End If

            s16f12 = New DshS16Rsp(prj.prjid, ack)
            For i = 0 To (err_count - 1)
                s16f12.add_error(i + 3, "errtext-" & i.ToString())
            Next
        Else ' decode_s16 error
            OutLog("  !! S16F11 decode error")
            ack = 0
            err_count = 1

            ' Without a decoded job, the reply carries a job id of four spaces and one error, code
            ' 5.
            s16f12 = New DshS16Rsp("    ", ack)
            s16f12.add_error(5, "S16F11 decode error")
        End If

        Dim s16f12_res As New PrilavelS16F12Response(eqid)
        s16f12_res.response(trid, s16f12)

        '''WP callback
        If ack = 1 Then
            If DshWpInfo.wp_proc IsNot Nothing Then
                proc_state = DshWpInfo.get_proc_state()
                If proc_state = 9 Then
                    Dim s16f12_com As New DshSV(eqid, 8227UI)
                    ret = s16f12_com.set_value(prj.prjid)

                    DshWpInfo.v_prjid = prj.prjid
                    DshWpInfo.set_prjid(prj.prjid)
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S16F11, 0, 0, IntPtr.Zero, IntPtr.Zero)
                End If
            End If
        End If
        prj.Dispose()
        s16f12.Dispose()
        s16f12_res.Dispose()
    End Sub

End Class
