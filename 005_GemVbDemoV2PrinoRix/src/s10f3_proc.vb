' Handles S10F3 terminal display by decoding into a DshTermMsg and showing it when decode returns
' 0, or logging the error otherwise. An S10F4 answer is sent on both paths, with err set to 0 on
' success and 1 on a decode failure.
Imports ObdeLia

Friend Class s10f3_proc

#Region "   Common Func"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

#End Region

#Region "  Encode, Decode"
    '/****************************************************************/
    '/*      Termial Display S10F3
    '/****************************************************************/
    Public Shared Sub s10f3(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        Dim OBJ As DshTermMsg
        Dim ei As Integer
        Dim err As Integer
        err = 0
        OBJ = New DshTermMsg
        ei = OBJ.decode(smsg)
        If (ei = 0) Then
            disp_DshTMsg.disp_DshTermMsg(OBJ)
        Else
            OutLog(" !! S10F3 decode error")
            err = 1
        End If

        '/**** Send Terminal Display Response ****/
        Dim OBJ10F4 As DshS10F4Response
        OBJ10F4 = New DshS10F4Response(eqid)
        OBJ10F4.response(trid, err)

    End Sub


#End Region

End Class
