' Sends terminal messages for one equipment id: S10F1 with one text, S10F3 with one text either on
' demand or every two seconds from a timer, and S10F5 with up to 32 texts collected in a list.
' Each send takes one of two paths based on the main form's send mode. Mode 0 starts the send and
' logs the result later in a shared callback; any other mode calls send_wait and logs the reply
' ack right away. The buttons enabled at load decide which messages this instance can send.
' Closing disposes the message objects and frees this form's slot in formid.fS10F1.
Imports System.Threading
Imports ObdeLia

Public Class formS10F1
    Public eqid As Integer
    Private fm As formMain
    Private t_info As New DshTermMsg
    Private tm_info As New DshTermMultiMsg
    Private txt_count As Integer = 0
    ''' <summary>
    ''' Bounds 0 to 31 give 32 slots; txt_count holds how many of them are filled.
    ''' </summary>
    Dim txt_list(31) As String

    ''' <summary>
    ''' Shared by every instance and passed ByRef to each send, so forms for different eqids write
    ''' the same variable; in wait mode it holds the ack read back after send_wait.
    ''' </summary>
    Private Shared ackc10 As Integer

    Private Sub formS10F1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fm = formMain.fm
        Me.Top = 0
        ' Places the form at the top of the screen, directly to the right of the main form.
        Me.Left = fm.Left + fm.Width

        ' When ck_equip returns True, S10F1 is the only send button left enabled; otherwise S10F1
        ' is disabled and the S10F3, S10F5, list and timer controls stay usable.
        If fm.ck_equip() Then
            btnAdd.Enabled = False
            btnErase.Enabled = False
            btnSendS10F3.Enabled = False
            btnSendS10F5.Enabled = False
            btnDisable.Enabled = False
            btnEnable.Enabled = False
        Else
            btnSendS10F1.Enabled = False
        End If
        cbTid.SelectedIndex = 0
        txtMsg.Text = "This is a sample text."
        txt_count = 0
        txtMsgs.Clear()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub formS10F1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        t_info.Dispose()
        tm_info.Dispose()
        ' Clears this form's entry in formid.fS10F1 for its eqid and re-enables the main form's
        ' btnTermMsg.
        formid.fS10F1(eqid) = Nothing
        formMain.fm.btnTermMsg.Enabled = True
    End Sub


#Region " S10F1 正の一次応答メッセージの場合 送信側のコーディング"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendS10F1.Click
        ' The combo index is zero-based and the terminal id starts at 1, so the first entry sends
        ' tid 1 and the third sends tid 3.
        t_info.set_info(cbTid.SelectedIndex + 1, txtMsg.Text)
        Dim s10f1_info As New DshS10F1Send(eqid, t_info)
        Dim ei As Integer
        If formMain.fm.get_send_mode() = 0 Then
            ' Mode 0 returns once the send starts; the outcome arrives later in callback_s10f1,
            ' which receives 1001 as upara.
            ei = s10f1_info.send_s10f1(ackc10, cback_s10f1, 1001)
            OutLog("  s10f1_info.send_s10f1() ei = " & ei.ToString())
            OutLog("    [text] = " & txtMsg.Text)
            formMain.fm.CrLf()
        Else
            ' Blocks the UI thread until the exchange ends; only when ei is 0 does ackc10 hold a
            ' reply worth logging.
            ei = s10f1_info.send_wait(ackc10)
            OutLog("  S10F1 send_wait() ei = " & ei.ToString())
            If ei = 0 Then
                OutLog("    ackc10 = " & ackc10.ToString())
                OutLog("    [text] = " & txtMsg.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A shared field holds one delegate instance, which stays referenced for every send and after
    ''' the form closes.
    ''' </summary>
    Private Shared cback_s10f1 As New PrilavelCallback.callback_s10f1(AddressOf callback_s10f1)
    Private Shared Function callback_s10f1( _
            ByVal eqid As Integer, _
            ByVal end_status As Integer, _
            ByRef ackc10 As Integer, _
            ByVal upara As UInt32) As Integer
        ' Logs end_status, and logs ackc10 only on status 0; eqid and upara are not read, and the
        ' result is always 0.
        OutLog("  ! callback_s10f1()  end_status = " & end_status.ToString() & vbLf)
        If end_status = 0 Then
            OutLog("                      ackc10     = " & ackc10.ToString() & vbLf)
        End If
        Return 0
    End Function

#End Region


#Region " S10F3 ページの終りでないメッセージの場合 送信側のコーディング(単一文字列)"
    Private Sub btnSendS10F3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendS10F3.Click
        t_info.set_info(cbTid.SelectedIndex + 1, txtMsg.Text)
        If formMain.fm.get_send_mode() = 1 Then
            ' In wait mode send_wait blocks, so it runs on its own thread to keep the form
            ' responsive and the repeating timer ticking. The thread gets its own copy of the
            ' message and text, so the form may change or dispose its fields meanwhile.
            Dim th_info As New DshTermMsg(cbTid.SelectedIndex + 1, txtMsg.Text)
            Dim th As New Thread(Sub() s10f3_thread(th_info))
            th.Start()
        Else
            Dim ei As Integer
            Dim s10f3_class As New DshS10F3Send(eqid, t_info)
            ' Uses the t_info filled above, and 1003 reaches callback_s10f3 as upara, including
            ' for timer-driven sends in mode 0.
            ei = s10f3_class.send_s10f3(ackc10, cback_s10f3, 1003)
            OutLog("  s10f3_class.send_s10f3() ei = " & ei.ToString())
            OutLog("    [text] = " & txtMsg.Text)
            formMain.fm.CrLf()
        End If
    End Sub

    Private Sub s10f3_thread(ByVal info As DshTermMsg) '１スレッド内の同期式関数の場合
        Dim s10f3_class As New DshS10F3Send(eqid, info)
        Dim ack As Integer = 0
        ' A local ack is used instead of the shared ackc10, so a send finishing on another path
        ' cannot overwrite this thread's result.
        Dim ei As Integer = s10f3_class.send_wait(ack)
        OutLog("  S10F3 send_wait() ei = " & ei.ToString)
        If ei = 0 Then
            OutLog("    ackc10 = " & ack.ToString)
            OutLog("    [text] = " & info.text)
        End If
        ' The thread owns its copy and disposes it after logging, whatever ei was.
        info.Dispose()
    End Sub

    Private Shared cback_s10f3 As New PrilavelCallback.callback_s10f3(AddressOf callback_s10f3)
    Private Shared Function callback_s10f3( _
            ByVal eqid As Integer, _
            ByVal end_status As Integer, _
            ByRef ackc10 As Integer, _
            ByVal upara As UInt32) As Integer
        OutLog("  ! callback_s10f3()  end_status = " & end_status.ToString() & vbLf)
        If end_status = 0 Then
            OutLog("                      ackc10     = " & ackc10.ToString() & vbLf)
        End If
        Return 0
    End Function

#End Region


#Region " S10F5 ページの終りでないメッセージの場合 送信側のコーディング(複数文字列)"
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim n As Integer = txt_count
        ' Once the 32 slots are full, further adds are ignored.
        If n >= txt_list.Length Then Return
        ' n is read before the increment, so with 3 texts stored the new text lands in slot 3 and
        ' txt_count becomes 4.
        txt_count += 1
        txt_list(n) = txtMsg.Text
        txtMsgs.Text = txtMsgs.Text + txtMsg.Text + vbCrLf
    End Sub

    Private Sub btnErase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnErase.Click
        ' Only the count and the display reset; old strings stay in txt_list but are overwritten
        ' by later adds and never read past txt_count.
        txt_count = 0
        txtMsgs.Clear()
    End Sub

    Private Sub btnSendS10F5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendS10F5.Click
        tm_info.tid = cbTid.SelectedIndex + 1
        ' tm_info is cleared and refilled from slots 0 to txt_count-1 on every send, so with
        ' txt_count 0 nothing is added.
        tm_info.clear()
        For n As Integer = 0 To txt_count - 1
            tm_info.add(txt_list(n))
        Next
        Dim s10f5_class As New DshS10F5Send(eqid, tm_info)
        If formMain.fm.get_send_mode() = 0 Then
            Dim ei As Integer
            ei = s10f5_class.send_s10f5(ackc10, cback_s10f5, 1005)
            OutLog("  s10f5_info.send_s10f5() ei = " & ei.ToString())
            OutLog("    [text] = ")
            For n As Integer = 0 To txt_count - 1
                OutLog("      " & txt_list(n))
            Next
            formMain.fm.CrLf()
        Else
            Dim ei As Integer
            ' Blocks the UI thread like the S10F1 wait path; the text list is logged only when ei
            ' is 0.
            ei = s10f5_class.send_wait(ackc10)
            OutLog("  S10F5 send_wait() ei = " & ei.ToString())
            If ei = 0 Then
                OutLog("    ackc10 = " & ackc10.ToString())
                OutLog("    [text] = ")
                For n As Integer = 0 To txt_count - 1
                    OutLog("      " & txt_list(n))
                Next
                formMain.fm.CrLf()
            End If
        End If
    End Sub

    Private Shared cback_s10f5 As New PrilavelCallback.callback_s10f5(AddressOf callback_s10f5)
    Private Shared Function callback_s10f5( _
            ByVal eqid As Integer, _
            ByVal end_status As Integer, _
            ByRef ackc10 As Integer, _
            ByVal upara As UInt32) As Integer
        OutLog("  ! callback_s10f5()  end_status = " & end_status.ToString() & vbLf)
        If end_status = 0 Then
            OutLog("                      ackc10     = " & ackc10.ToString() & vbLf)
        End If
        Return 0
    End Function

#End Region


#Region " S10F3_Enable, S10F3_Disable のコーディング"
    Private Sub btnDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisable.Click
        ' Stops the repeating S10F3 sends and swaps which of Enable and Disable can be pressed.
        timer1.Enabled = False
        btnEnable.Enabled = True
        btnDisable.Enabled = False
    End Sub

    Private Sub btnEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnable.Click
        t_count = 0                   '入力済み言語の電文数の初期化
        timer1.Interval = 2000        '送信間隔[ms]
        timer1.Enabled = True         '送信開始
        btnEnable.Enabled = False
        btnDisable.Enabled = True
    End Sub

    ''' <summary>
    ''' Shared across instances, so Enable on any open form resets the count shown in every form's
    ''' next tick.
    ''' </summary>
    Private Shared t_count As Integer = 0
    Private Sub timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timer1.Tick
        timer1.Enabled = False    '送信停止
        t_count += 1
        txtCount.Text = t_count.ToString()
        OutLog("**?? timer1_Tick()")
        ' The timer stays off while the send call runs and restarts after it returns, so the next
        ' tick comes about 2000 ms after the call ends, not after the previous tick.
        Call btnSendS10F3_Click(sender, e)
        timer1.Enabled = True     '送信開始
    End Sub
#End Region

End Class
