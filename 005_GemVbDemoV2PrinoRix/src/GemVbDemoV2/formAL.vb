Imports GemVbDemoV2.PrinoRix
Imports ObdeLia
Namespace Global.GemVbDemoV2
Partial Friend Class formAL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls and timer1 stay Nothing until InitializeComponent runs here.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Must be assigned before the form loads, because Load builds the alarm object and the S5F5
    ''' request from it, and the closing handler clears the formid.fAL slot indexed by it.
    ''' </summary>
    Public eqid As Integer
    Private fm As formMain
    Private Const MAX_ID As Integer = 1024
    ''' <summary>
    ''' id_list and name_list are parallel arrays: entry i of each describes the same alarm, and
    ''' cbId's item index maps straight into them, so their order must match the combo box.
    ''' </summary>
    Private id_list(MAX_ID - 1) As UInteger
    Private name_list(MAX_ID - 1) As String
    ''' <summary>
    ''' Number of valid entries filled by get_id_list at load; the timer's wrap-around depends on
    ''' it.
    ''' </summary>
    Private id_count As Integer
    Private al_class As DshAlarm
    ''' <summary>
    ''' Shared so the shared S5F1 callback, which has no form instance, can address this window when
    ''' the count changes.
    ''' </summary>
    Private Shared h_al As IntPtr

    Private s5f5_info As PrilavelS5F5Send       ' 要求ALIDリスト
    Private Shared ackc5 As Integer = 0
    Private Shared al_list As PrilavelAlarmList

    ''' <summary>
    ''' Held in shared fields, so each delegate stays reachable for as long as the class is loaded,
    ''' not just for the duration of the send call.
    ''' </summary>
    Private Shared cback_s5f1 As New PrilavelCallback.callback_s5f1(AddressOf callback_S5F1)
    Private Shared cback_s5f3 As New PrilavelCallback.callback_s5f3(AddressOf callback_S5F3)
    Private Shared cback_s5f5 As New PrilavelCallback.callback_s5f5(AddressOf callback_S5F5)

    ''' <summary>
    ''' Together with s5f1_end_flag, this drives the timer handshake: the loop flag says continuous
    ''' sending is active, and the end flag says the previous S5F1 has finished so the next one may
    ''' go.
    ''' </summary>
    Private Shared s5f1_loop_flag As Integer = 0    ' s5f1連続送信中 1:yes
    Private Shared s5f1_end_flag As Integer = 0     ' s5f1完了 0:not-end, 1:end
    Private Shared s5f1_count As Integer = 0        ' s5f1回数

    Private f_dgv As formDgv = Nothing              ' formDgv

    ''' <summary>
    ''' Places the form to the right of the main form and enables only the groups matching the role
    ''' reported by ck_equip. It then preselects combo defaults and fills cbId from the alarm
    ''' definitions for eqid.
    ''' </summary>
    Private Sub formAL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fm = formMain.fm
        Me.Top = 0
        Me.Left = fm.Left + fm.Width
        ' Captured here because the shared callback needs it, and a handle only exists once the
        ' window has been created.
        h_al = Me.Handle
        If fm.ck_equip() Then
            gbS5F3.Enabled = False
            gbS5F5.Enabled = False
        Else                ' Host
            gbS5F1.Enabled = False
        End If
        ' Index 1 means enabled under btnSetEnable's mapping, where any nonzero index turns the
        ' alarm on, and 発生 under btnNAlarm's alarm flag comment.
        cbOnOff.SelectedIndex = 1
        cbAlFlag.SelectedIndex = 1
        cbTarget.SelectedIndex = 0

        al_class = New DshAlarm(eqid)
        s5f5_info = New PrilavelS5F5Send(eqid)
        id_count = al_class.get_id_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        For i As Integer = 0 To id_count - 1
            cbId.Items.Add(name_list(i))
        Next
        If id_count > 0 Then cbId.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Stops the timer and the loop before the window goes away, so no further tick fires a send.
    ''' It also removes this form from formid.fAL, re-enables the main form's launch button and
    ''' tells an open formDgv to close through its flag.
    ''' </summary>
    Private Sub formAL_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        timer1.Enabled = False
        s5f1_loop_flag = 0
        formid.fAL(eqid) = Nothing
        fm.btnAl.Enabled = True
        If f_dgv IsNot Nothing Then f_dgv.close_flag = 1    ' formDgv終了フラグ設定
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    ''' <summary>
    ''' Resolves the combo selection to an ALID and makes it current in al_class, so the property
    ''' reads that follow (name, alcd, altx, enabled, ceid_on/off) refer to it. A negative set_alid
    ''' result is only logged, and the ALID is still returned.
    ''' </summary>
    Private Function get_id() As UInteger
        Dim alid As UInteger = id_list(cbId.SelectedIndex)
        If al_class.set_alid(alid) < 0 Then
            OutLog("!! alid invalid")
        Else
            OutLog("** alid = " + alid.ToString() + " " + name_list(cbId.SelectedIndex))
        End If
        Return alid
    End Function

    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        OutLog("----- ALID List -----")
        ' Refills the form's arrays as well as logging them; cbId and id_count are not rebuilt
        ' here.
        Dim count As Integer = al_class.get_id_list(id_list, name_list, MAX_ID)
        For i As Integer = 0 To count - 1
            OutLog("   " + DshLib.LeftPad(i.ToString(), 3) + ". = " + DshLib.LeftPad(id_list(i).ToString(), 5) + " " + name_list(i) + vbLf)
        Next
    End Sub

    Private Sub btnName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnName.Click
        get_id()
        OutLog("    name = " + al_class.name)
    End Sub

    Private Sub btnAlcd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlcd.Click
        get_id()
        ' Formatted as at least two lowercase hex digits, so 5 prints as 0x05 and 130 as 0x82.
        OutLog("    alcd = 0x" + al_class.alcd.ToString("x2"))
    End Sub

    Private Sub btnAltx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAltx.Click
        get_id()
        OutLog("    altx = " + al_class.altx)
    End Sub

    Private Sub btnSetEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetEnable.Click
        OutLog("----- aled set (on/off) -----")
        get_id()
        ' Index 0 means off, and any other index means on.
        Dim enabled As Boolean = (cbOnOff.SelectedIndex <> 0)
        Dim ei As Integer = al_class.set_enabled(enabled)
        OutLog("    " + If(enabled, "有効", "無効") + "  ei=" + ei.ToString())
    End Sub

    Private Sub btnGetEnabled_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetEnabled.Click
        OutLog("----- aled get (on/off) -----")
        get_id()
        OutLog(If(al_class.enabled, "    有効", "    無効"))
    End Sub

    Private Sub btnCeOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCeOn.Click
        get_id()
        OutLog("    ON時 ceid = " + al_class.ceid_on.ToString())
    End Sub

    Private Sub btnCeOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCeOff.Click
        get_id()
        OutLog("    OFF時 ceid = " + al_class.ceid_off.ToString())
    End Sub

    '' ------------------------------------------------------------
    '' アラーム通知 s5f1
    '' ------------------------------------------------------------
    Private Sub btnNAlarm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNAlarm.Click
        ' A new S5F1 object is built on each click for the selected ALID and disposed at the end
        ' of this handler in both modes.
        Dim alid As UInteger = id_list(cbId.SelectedIndex)
        Dim alflag As Integer = cbAlFlag.SelectedIndex      ' 0:復旧 1:発生
        Dim s5f1_info As New PrilavelS5F1Send(eqid, alid)
        Dim ei As Integer
        ' Mode 0 sends asynchronously, so counting and the end flag are handled later in
        ' callback_S5F1. Any other mode blocks in send_wait and does that work inline.
        If fm.get_send_mode() = 0 Then
            ei = s5f1_info.send(alflag, cback_s5f1, 501UI)
            OutLog("  send_s5f1() alid = " + alid.ToString() + "  " + name_list(cbId.SelectedIndex))
            OutLog("    ei = " + ei.ToString())
            ' No callback follows a refused send.
            If ei <> 0 Then s5f1_end_flag = 1
        Else
            ei = s5f1_info.send_wait(alid, alflag)
            OutLog("  S5F1 send_wait() alid = " + alid.ToString() + "  " + name_list(cbId.SelectedIndex))
            OutLog("    ei = " + ei.ToString())
            If ei = 0 Then
                s5f1_count = s5f1_count + 1
                txtS5F1Count.Text = s5f1_count.ToString()
            End If
            ' Set even when the send fails, so a failed synchronous send does not stall the timer
            ' loop.
            s5f1_end_flag = 1
        End If
        s5f1_info.Dispose()
    End Sub

    ''' <summary>
    ''' Runs without a form instance, so it touches only shared state. Instead of setting
    ''' txtS5F1Count directly, it sends message 3005 to h_al, and WndProc then updates the text.
    ''' </summary>
    Private Shared Function callback_S5F1(ByVal eqid As Integer, ByVal end_status As Integer, ByVal alid As UInteger, ByVal upara As UInteger) As Integer
        DshLog.log("  ! GemNotifyAlarmCallback() end_status = " + end_status.ToString() + vbLf)
        DshLog.log("    alid = " + alid.ToString() + vbLf)
        If end_status = 0 Then
            s5f1_count = s5f1_count + 1
            WinAPI.SendMessage(h_al, 3005, 0, 0)
        End If
        ' Set whatever the status, so a failed notification still releases the next timer tick.
        s5f1_end_flag = 1       ' end flag
        Return 0
    End Function

    ''' <summary>
    ''' Toggles continuous sending. Starting resets the count and presets the end flag to 1, so the
    ''' first tick can send at once instead of waiting for a callback.
    ''' </summary>
    Private Sub btnContS5F1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContS5F1.Click
        If s5f1_loop_flag = 1 Then      ' 送信中なら 停止
            timer1.Enabled = False
            s5f1_loop_flag = 0
            btnContS5F1.Text = "連続送信開始"
        Else                            ' 停止中なら開始
            s5f1_count = 0
            txtS5F1Count.Text = s5f1_count.ToString()
            btnContS5F1.Text = "連続送信停止"
            s5f1_loop_flag = 1
            s5f1_end_flag = 1
            timer1.Interval = 100
            timer1.Enabled = True
        End If
    End Sub

    '' ALIDを順番に送り、前回の通知が終わるまで次を送らない
    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick
        ' A tick that finds the previous send unfinished does nothing, so at most one S5F1 is
        ' outstanding from the loop while the 100 ms ticks keep polling.
        If s5f1_end_flag <> 1 Then Return     ' lock
        If s5f1_loop_flag <> 1 Then Return    ' lock
        ' Cleared before sending; callback_S5F1 or the synchronous path sets it again.
        s5f1_end_flag = 0

        ' Advances cyclically: with id_count 3, index 2 wraps to 0 and index 0 moves to 1.
        If cbId.SelectedIndex >= id_count - 1 Then
            cbId.SelectedIndex = 0
        Else
            cbId.SelectedIndex = cbId.SelectedIndex + 1
        End If

        ' Reuses the button handler, so the loop sends exactly what a manual click would, using
        ' the newly selected ALID.
        btnNAlarm_Click(sender, e)
    End Sub

    '' ------------------------------------------------------------
    '' アラーム有効/無効要求 s5f3
    '' ------------------------------------------------------------
    Private Sub btnS5F3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS5F3.Click
        Dim alid As UInteger = id_list(cbId.SelectedIndex)
        ' all_flag and aled come straight from combo indexes, and set_info receives the selected
        ' ALID even when all_flag is 1.
        Dim all_flag As Integer = cbTarget.SelectedIndex       ' 0:個別 1:全ALID
        Dim aled As Integer = cbOnOff.SelectedIndex
        Dim s5f3_info As New PrilavelS5F3Send(eqid)
        s5f3_info.set_info(alid, aled, all_flag)
        Dim ei As Integer
        If fm.get_send_mode() = 0 Then
            ' This passes the shared ackc5 field. In mode 0, the reply reaches callback_S5F3
            ' through its own ByRef parameter, which shadows that field.
            ei = s5f3_info.send(ackc5, cback_s5f3, 503UI)
            OutLog("  send_class.send_S5F3() ei = " + ei.ToString())
        Else
            ei = s5f3_info.send_wait(ackc5)
            OutLog("  S5F3 send_wait() ei = " + ei.ToString())
            If ei = 0 Then OutLog("    ackc5 = " + ackc5.ToString())
        End If
    End Sub

    Private Shared Function callback_S5F3(ByVal eqid As Integer, ByVal end_status As Integer, ByRef ackc5 As Integer, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S5F3 Callback() end_status = " + end_status.ToString() + vbLf)
        DshLog.log("    upara = " + upara.ToString() + vbLf)
        If end_status = 0 Then
            DshLog.log("    ackc5 = " + ackc5.ToString() + vbLf)
        End If
        Return 0
    End Function

    '' ------------------------------------------------------------
    '' アラームリスト要求 s5f5
    '' ------------------------------------------------------------
    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' Keeps the request's ALID list and lstAlid in step: btnAdd appends to both and this
        ' empties both.
        s5f5_info.clear()
        lstAlid.Items.Clear()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' The ALID comes from id_list while the list box shows the combo text, and both come from
        ' the same selected index.
        s5f5_info.add_alid(id_list(cbId.SelectedIndex))
        lstAlid.Items.Add(cbId.Text)
    End Sub

    Private Sub btnS5F5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS5F5.Click
        ' Kept in a field because the callback path disposes it.
        al_list = New PrilavelAlarmList()
        Dim ei As Integer
        ' In mode 0, callback_S5F5 displays and disposes al_list. In the other mode, this handler
        ' disposes it after send_wait returns and displays it only when ei is 0.
        If fm.get_send_mode() = 0 Then
            ei = s5f5_info.send(al_list, cback_s5f5, 505UI)
            OutLog("  send_class.send_S5F5() ei = " + ei.ToString())
        Else
            ei = s5f5_info.send_wait(al_list)
            OutLog("  S5F5 send_wait() ei = " + ei.ToString())
            If ei = 0 Then disp_alarm.disp_DshAlarmList(al_list)
            al_list.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Disposes the list whatever the status, completing the hand-off made by btnS5F5 in mode 0.
    ''' </summary>
    Private Shared Function callback_S5F5(ByVal eqid As Integer, ByVal end_status As Integer, ByRef rsinfo As PrilavelAlarmList, ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S5F5 Callback() end_status = " + end_status.ToString() + vbLf)
        DshLog.log("    upara = " + upara.ToString() + vbLf)
        If end_status = 0 Then
            disp_alarm.disp_DshAlarmList(rsinfo)
        End If
        rsinfo.Dispose()
        Return 0
    End Function

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' 3005 comes from callback_S5F1 after a counted notification. On 3019, f_dgv is cleared so
        ' the closing handler skips it, and the button is re-enabled so another grid window can be
        ' opened.
        If m.Msg = 3005 Then        ' s5f1回数表示更新
            txtS5F1Count.Text = s5f1_count.ToString()
        ElseIf m.Msg = 3019 Then    ' formDgv 終了
            btnShowDgv.Enabled = True
            f_dgv = Nothing
        End If
        ' Base processing runs for every message, including the two handled above.
        MyBase.WndProc(m)
    End Sub

    Private Sub btnShowDgv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowDgv.Click
        ' f_caller gives formDgv a reference back to this form. The button stays disabled until
        ' message 3019 re-enables it, so this form opens one grid window at a time.
        f_dgv = New formDgv
        f_dgv.f_caller = Me
        f_dgv.set_XDGV(formDgv.XDGV_AL)
        btnShowDgv.Enabled = False
        f_dgv.Show()
    End Sub
End Class
End Namespace
