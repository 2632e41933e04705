' Handles S15F13 recipe create or update requests. It decodes into a DshRecipe, stores it with
' set() and displays it only if storing succeeded. The ack is then taken from formAckSet(20), and
' the reply is sent as S15F14 through a RecipeResponse. When the ack is 0, a WP process exists and
' its state is 101, the recipe id goes to status variable 8226 and to DshWpInfo before a
' REQ_MSG_S15F13 notice.
Imports ObdeLia

Friend Class s15f13_proc
#Region "  Commom Func"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub
#End Region


#Region "  Encode, Decode"
    Public Shared Sub s15f13(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        OutLog("  S15F13 : Create / Update Recipe Request")
        Dim req_class As DshRecipe
        Dim rsp_obj As RecipeResponse
        Dim result_class As PrilavelS15F14Response
        Dim ei As Integer
        Dim err As Integer
        Dim err_cnt As Integer

        Dim i As Integer
        Dim pstate As Integer

        err = 0
        err_cnt = 0


        req_class = New DshRecipe(eqid)
        ei = req_class.decode(smsg)
        If ei = 0 Then
            ei = req_class.set()
            If ei = 0 Then
                disp_rcp_info.disp_DshRecipe(req_class)
            End If

            err = formAckSet.get_ack_data(20)
            ' A non-zero ack adds three errors with codes 2, 3 and 4 (i + 2) and texts err_text-0
            ' to err_text-2.
            If err <> 0 Then
                err_cnt = 3
            End If
            rsp_obj = New RecipeResponse(err)
            For i = 0 To (err_cnt - 1)
                rsp_obj.add_error(i + 2, "err_text-" & i.ToString)
            Next
        Else
            err = 5
            ' On decode failure err_cnt is 1, so ack 5 goes out with one error, code 2 and text
            ' err_text-0.
            err_cnt = 1
            rsp_obj = New RecipeResponse(err)
            For i = 0 To (err_cnt - 1)
                rsp_obj.add_error(i + 2, "err_text-" & i.ToString)
            Next
        End If

        ' rsp_obj is created in both branches, so it is always set when the reply is sent and when
        ' it is disposed below.
        result_class = New PrilavelS15F14Response(eqid)
        result_class.response(trid, rsp_obj)

        '/*------------------------------------------*/
        '/*  WP Send                                 */
        '/*------------------------------------------*/
        If err = 0 Then
            If DshWpInfo.wp_proc IsNot Nothing Then
                pstate = DshWpInfo.get_proc_state()
                If pstate = 101 Then
                    ' MSG.SV_RCPID
                    Dim GSV = New ObdeLia.DshSV(eqid, 8226UI)
                    ei = GSV.set_value(req_class.rcpid)
                    DshWpInfo.v_rcpid = req_class.rcpid
                    DshWpInfo.set_rcpid(req_class.rcpid)
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_MSG_S15F13, 0, 0, IntPtr.Zero, IntPtr.Zero)
                End If
            End If

        End If

        req_class.Dispose()
        rsp_obj.Dispose()
        result_class.Dispose()
    End Sub

#End Region

End Class
