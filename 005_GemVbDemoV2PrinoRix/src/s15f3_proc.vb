' Handles a recipe name action request. The message is decoded into a DshRecipeNameAction and
' displayed, an ack is chosen, and a RecipeResponse is sent back with the request's trid.
Imports ObdeLia


Class s15f3_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s15f3(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog(" S15F3 : Recipe Name Action Request")

        Dim rn_action As New DshRecipeNameAction()
        Dim ack = 0
        Dim i, err_count, ret As Integer
        err_count = 0

        ret = rn_action.decode(smsg)
        Dim s15f4 As RecipeResponse
        If ret = 0 Then
            disp_rcp_info.disp_DshRecipeNameAction(rn_action)

            ' The ack comes from formAckSet.get_ack_data(18). Any non-zero value adds two errors
            ' with codes i*2+5, which gives 5 and 7.
            ack = formAckSet.get_ack_data(18)
            If ack <> 0 Then
                err_count = 2
            End If
            s15f4 = New RecipeResponse(ack)
            For i = 0 To (err_count - 1)
                s15f4.add_error(i * 2 + 5, "errtext-" + i.ToString())
            Next
        Else
            OutLog(" !! S15F3 decode error")
            ' A decode failure replies with ack 5 and one error, code 5.
            ack = 5
            err_count = 1
            s15f4 = New RecipeResponse(ack)
            For i = 0 To (err_count - 1)
                s15f4.add_error(i * 2 + 5, "errtext-" + i.ToString())
            Next

        End If

        ''reply
        Dim s15f4_rsp As New PrilavelS15F4Response(eqid)
        s15f4_rsp.response(trid, s15f4)
    End Sub

End Class
