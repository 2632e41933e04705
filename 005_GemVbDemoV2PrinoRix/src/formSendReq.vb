Imports System.Runtime.InteropServices
Imports ObdeLia

''' <summary>
''' 1次Msg送信: sends SxFy (W-bit as checked) with an optional ASCII item to formMain's current
''' eqid through GemSendPrimary, and logs the reply.
''' </summary>
Public Class formSendReq
    Private Shared cback_send As New prilavel_api.CallbackSendPrimary(AddressOf callback_send)

    Private Sub formSendReq_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = 0
        Me.Left = formid.fm.Left + formid.fm.Width
    End Sub

    Private Sub formSendReq_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        formid.fm.btnMsgSend.Enabled = True
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Close()
    End Sub

    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Dim smsg As New DshMessage()
        smsg.stream = Convert.ToInt32(txtStream.Text)
        smsg.function = Convert.ToInt32(txtFunction.Text)
        smsg.wbit = If(chkWbit.Checked, 1, 0)
        Dim text As String = txtData.Text
        smsg.length = 16 + text.Length
        smsg.buffer = Marshal.AllocCoTaskMem(smsg.length)
        HSMS.D_InitItemPut(smsg)
        If text <> "" Then HSMS.D_PutItem(smsg, HSMS.F_A, text, text.Length)

        Dim eqid As Integer = formid.fm.eqid
        Dim ei As Integer
        OutLog("  S" + smsg.stream.ToString + "F" + smsg.function.ToString + " W=" + smsg.wbit.ToString + " send")
        If formid.fm.get_send_mode() = 0 Then
            Dim rptr As IntPtr = IntPtr.Zero
            ei = prilavel_api.GemSendPrimary(eqid, smsg, rptr, cback_send, 18UI)
            OutLog("  GemSendPrimary() ei = " + ei.ToString)
        Else
            Dim rmsg As New DshMessage()
            ei = prilavel_api.GemSendPrimary(eqid, smsg, rmsg, CType(Nothing, prilavel_api.CallbackSendPrimary), 0UI)
            OutLog("  GemSendPrimary() send_wait ei = " + ei.ToString)
            If ei = 0 AndAlso rmsg.buffer <> IntPtr.Zero Then
                disp_reply(rmsg)
                DshLib.DshFreeMessage(rmsg)
            End If
        End If
        Marshal.FreeCoTaskMem(smsg.buffer)
    End Sub

    Private Shared Sub disp_reply(ByRef rmsg As DshMessage)
        OutLog("  reply S" + rmsg.stream.ToString + "F" + rmsg.function.ToString + " length = " + rmsg.length.ToString)
    End Sub

    Private Shared Function callback_send(ByVal eqid As Integer, ByVal end_status As Integer, ByVal rmsg As IntPtr, ByVal upara As UInteger) As Integer
        OutLog("  ! send primary callback() end_status = " + end_status.ToString)
        If end_status = 0 AndAlso rmsg <> IntPtr.Zero Then
            Dim m As DshMessage = CType(Marshal.PtrToStructure(rmsg, GetType(DshMessage)), DshMessage)
            disp_reply(m)
        End If
        Return 0
    End Function
End Class
