' Handles a recipe rename request. PrilavelRecipeRename decodes the message and performs the
' rename through do_rename. The outcome sets the ack of the RecipeResponse, which is sent back
' through PrilavelS15F6Response.
Imports ObdeLia

Class s15f5_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s15f5(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog(" S15F5 : Recipe Rename Request")

        Dim rename As New PrilavelRecipeRename(eqid)
        Dim ack = 0
        Dim i, err_count, ret As Integer
        err_count = 0

        ret = rename.decode(smsg)
        Dim s15f16 As RecipeResponse
        If ret = 0 Then
            disp_rcp_info.disp_DshRecipeRename(rename)

            ' Here the ack comes from the rename result, not from formAckSet. A negative return
            ' gives ack 1 and three errors with codes 2, 3 and 4.
            ret = rename.do_rename()
            If ret < 0 Then ack = 1
            If ack <> 0 Then
                err_count = 3
            End If

            s15f16 = New RecipeResponse(ack)
            For i = 0 To (err_count - 1)
                s15f16.add_error(i + 2, "err_text-" + i.ToString())
            Next
        Else
            OutLog(" !! S15F5 decode error")
            ' A decode failure replies with ack 5 and one error, code 2.
            ack = 5
            err_count = 1
            s15f16 = New RecipeResponse(ack)
            For i = 0 To (err_count - 1)
                s15f16.add_error(i + 2, "err_text-" + i.ToString())
            Next

        End If

        ''Reply
        Dim s15f16_rsp As New PrilavelS15F6Response(eqid)
        s15f16_rsp.response(trid, s15f16)

    End Sub

End Class
