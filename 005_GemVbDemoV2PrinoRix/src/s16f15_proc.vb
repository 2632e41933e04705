' Creates several process jobs from one request. DshMultiPrj decodes the list, each job is
' displayed, and a DshS16MultiPrjRsp carrying the joined job ids is returned. When ack is 1, the
' first job is handed to DshWpInfo in the same way the single job create does. All objects are
' disposed after the reply.
Imports ObdeLia

Class s16f15_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s16f15(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog("  S16F15 : Multi PRJob Create")

        Dim i, ack, err_count, ret As Integer
        Dim proc_state As Integer

        Dim mprj As New DshMultiPrj(eqid)
        err_count = 0
        ack = 0

        ret = mprj.decode(smsg)
        Dim s16f16 As DshS16MultiPrjRsp
        If ret = 0 Then
            OutLog("---- S16F15 - prj count = " & mprj.count.ToString() & "----")
            If mprj.count > 0 Then
                For i = 0 To (mprj.count - 1)
                    disp_prj_info.disp_DshPrj(mprj.list(i))
                Next
            End If

            ' If formAckSet.get_ack_data(23) returns 0, five errors are added with codes 3 through
            ' 7.
            ack = formAckSet.get_ack_data(23)
            If ack = 0 Then
                err_count = 5
            End If

            s16f16 = New DshS16MultiPrjRsp(ack)
            ' Ids are appended with no separator, so jobs "AB" and "CD" give "ABCD".
            For i = 0 To mprj.count - 1
                s16f16.prjid = s16f16.prjid & mprj.list(i).prjid
            Next
            For i = 0 To (err_count - 1)
                s16f16.add_error(i + 3, "errtext-" & i.ToString())
            Next
        Else ' decode_s16 error
            OutLog("  !! S16F15 decode error")
            ' A decode failure sends ack 0, a job id of four spaces and one error, code 5.
            ack = 0
            s16f16 = New DshS16MultiPrjRsp(ack)
            s16f16.prjid = s16f16.prjid & "    "
            s16f16.add_error(5, "Decode Error")
        End If

        Dim s16f16_res As New PrilavelS16F16Response(eqid)
        s16f16_res.response(trid, s16f16)

        '''wp callback
        If ack = 1 Then
            If DshWpInfo.wp_proc IsNot Nothing Then
                proc_state = DshWpInfo.get_proc_state()
                ' The count check keeps list(0) from being read on an empty list. The process
                ' state is moved to 10 before the job id is stored and the message is sent.
                If proc_state = 9 AndAlso mprj.count > 0 Then
                    Dim s16f16_com As New DshSV(eqid, 8227UI)
                    ret = s16f16_com.set_value(mprj.list(0).prjid)

                    DshWpInfo.set_proc_state(10)
                    DshWpInfo.v_prjid = mprj.list(0).prjid
                    DshWpInfo.set_prjid(mprj.list(0).prjid)
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S16F11, 0, 0, IntPtr.Zero, IntPtr.Zero)
                End If
            End If
        End If
        mprj.Dispose()
        s16f16.Dispose()
        s16f16_res.Dispose()

    End Sub

End Class
