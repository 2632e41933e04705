' Handles an incoming S10F1 terminal display message. It decodes the message into a DshTermMsg and
' shows it, or logs a decode error. It then answers with S10F2 carrying err, which is 0 on success
' and 1 on failure. The answer is sent through DshS10F2Response when rsp_mode is 0, and is
' otherwise encoded by hand.
Imports System.Runtime.InteropServices
Imports ObdeLia

Friend Class s10f1_proc
    ''' <summary>
    ''' Chooses how the S10F2 answer is built; it starts at 1 and nothing in this class changes it,
    ''' so the hand-encoded branch is taken.
    ''' </summary>
    Private Shared rsp_mode As Integer = 1

#Region "  Common Function"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub
#End Region


#Region "  Encode, Decode"
    '/****************************************************************/
    '/*      Termial Display S10F1
    '/****************************************************************/
    Public Shared Sub s10f1(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        Dim OBJ As DshTermMsg
        Dim ei As Integer
        Dim err As Integer
        err = 0
        OBJ = New DshTermMsg
        ei = OBJ.decode(smsg)
        If (ei = 0) Then
            disp_DshTMsg.disp_DshTermMsg(OBJ)
        Else
            OutLog(" !! S10F1 decode error")
            err = 1
        End If

        '/**** Send Terminal Display Response ****/
        If (rsp_mode = 0) Then
            Dim OBJ10F2 As DshS10F2Response
            OBJ10F2 = New DshS10F2Response(eqid)
            OBJ10F2.response(trid, err)
        Else

            Dim smsg10f2 As DshMessage
            smsg10f2 = New DshMessage
            smsg10f2.stream = 10
            smsg10f2.function = 2
            smsg10f2.wbit = 0
            Dim ptr_smsg10f2 As IntPtr
            ' The 128-byte buffer is unmanaged memory and must stay allocated until send_response
            ' returns, which is why it is freed only after the send.
            ptr_smsg10f2 = Marshal.AllocCoTaskMem(128)
            smsg10f2.buffer = ptr_smsg10f2
            smsg10f2.length = 128
            HSMS.D_InitItemPut(smsg10f2)

            HSMS.D_PutItem(smsg10f2, 8, err, 1)

            DshEquipment.send_response(eqid, trid, smsg10f2)

            Marshal.FreeCoTaskMem(ptr_smsg10f2)

        End If

    End Sub

  
#End Region

End Class
