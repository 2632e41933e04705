' Handles S10F5 multi-line terminal display by decoding into a DshTermMultiMsg and showing it when
' decode returns 0, or logging the error otherwise. An S10F6 answer is sent on both paths, with
' err set to 0 on success and 1 on a decode failure.
Imports ObdeLia


Friend Class s10f5_proc
#Region "   Common Func"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

#End Region

#Region "  Encode, Decode"
    '/****************************************************************/
    '/*      Termial Display Multi S10F5
    '/****************************************************************/
    Public Shared Sub s10f5(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        Dim OBJ As DshTermMultiMsg
        Dim ei As Integer
        Dim err As Integer
        err = 0
        OBJ = New DshTermMultiMsg
        ei = OBJ.decode(smsg)
        If (ei = 0) Then
            disp_DshTMsg.disp_DshTermMultiMsg(OBJ)
        Else
            OutLog(" !! S10F5 decode error")
            err = 1
        End If

        '/**** Send Terminal Display Response ****/
        Dim OBJ10F6 As DshS10F6Response
        OBJ10F6 = New DshS10F6Response(eqid)
        OBJ10F6.response(trid, err)

    End Sub

  
#End Region

End Class
