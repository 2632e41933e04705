' Handles a recipe retrieve request. The message is decoded into a DshRecipeRetrieve and, on
' success, shown through disp_rcp_info. A RecipeSectionResponse is then sent back through
' PrilavelS15F18Response using the same eqid and trid.
Imports ObdeLia

Class s15f17_proc

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s15f17(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog(" S15F17 : Recipe Retrieve Request")
        Dim ret As Integer
        Dim ack, i As Integer
        ack = 0
        i = 0

        Dim rcp_retrieve As New DshRecipeRetrieve()

        ret = rcp_retrieve.decode(smsg)

        Dim s15f18 As RecipeSectionResponse
        ' On success i stays 0, so the loop adds no error entries and the reply carries ack 0.
        If ret = 0 Then
            disp_rcp_info.disp_DshRecipeRetrieve(rcp_retrieve)

            s15f18 = New RecipeSectionResponse
            s15f18.set_init_info(1, "rcp_body", ack)
            For j As Integer = 0 To i - 1
                s15f18.add_err(j + 2, "err_text-" & j.ToString())
            Next

        Else
            ' A decode failure gives ack 5 with one error: code 2, text "err_text-0".
            ack = 5
            i = 1
            s15f18 = New RecipeSectionResponse
            s15f18.set_init_info(1, "rcp_body", ack)
            For j As Integer = 0 To i - 1
                s15f18.add_err(j + 2, "err_text-" & j.ToString())
            Next
        End If

        ''Reply
        Dim s15f18_rsp As New PrilavelS15F18Response(eqid)
        s15f18_rsp.response(trid, s15f18)
    End Sub

End Class
