' Keeps a per-stream table of function numbers for one equipment id and keeps it in step with a
' DshSpool object, logging through DshLog. Load fills the table from GetSpoolInfo for streams 1 to
' 127. Add writes to both the table and req_class. Set rebuilds a req_class stream from the table,
' and Get copies a req_class stream back into the table. A PrilavelSpoolSend collects stream lists
' for an S2F43 send, and both the S2F43 and S6F23 sends report back through shared callbacks that
' log the end status.
Imports ObdeLia

Public Class formSPOOL

    ''' <summary>
    ''' Must be set before Load, because it builds the DshSpool and is the slot cleared in
    ''' formid.fSPOOL on close.
    ''' </summary>
    Public eqid As Integer
    Dim fm As formMain

    Dim req_class As DshSpool   'DSH Class
    ''' <summary>
    ''' Shared, so every instance of this form holds only the response object created by the most
    ''' recent S2F43 send.
    ''' </summary>
    Private Shared rsp_class As DshSpoolRsp

    ''' <summary>
    ''' Only the first f_count entries of f_list are valid. Zeroing the count hides the later
    ''' entries without clearing them.
    ''' </summary>
    Structure TSP_LIST
        Dim f_count As Integer
        Dim f_list() As Integer
    End Structure

    ''' <summary>
    ''' Indexed directly by stream number. Load initializes 1 to 127 only, so entry 0 keeps a
    ''' Nothing f_list.
    ''' </summary>
    Public s_f_list(0 To 127) As TSP_LIST
    Dim w_count As Integer = 0 'work
    ''' <summary>
    ''' Add Info accumulates stream lists here, and Reset Info replaces it with a new, empty
    ''' instance.
    ''' </summary>
    Dim send_class As New PrilavelSpoolSend

    Private Sub formSPOOL_Load( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles MyBase.Load
        Dim n As Integer

        fm = formid.fm
        Me.Top = 0
        ' Places this form against the right edge of the main form, at the top of the screen.
        Me.Left = fm.Left + fm.Width

        If fm.ck_equip() = True Then
            gbSxFy.Enabled = False
        End If
        cbStream.SelectedIndex = 0
        cbFunction.SelectedIndex = 0

        '<all s/f display>
        req_class = New DshSpool(eqid)
        ' Each stream gets 16 slots, which caps Add at 16 functions. A zero or negative count from
        ' GetSpoolInfo leaves f_count at 0.
        For s As Integer = 1 To 127
            Me.s_f_list(s).f_count = 0
            Me.s_f_list(s).f_list = New Integer(0 To 15) {}
            n = req_class.GetSpoolInfo(s, Me.s_f_list(s).f_list)
            If n > 0 Then
                Me.s_f_list(s).f_count = n
            End If
        Next s
    End Sub

    Private Sub formSPOOL_FormClosing( _
           ByVal sender As Object, _
           ByVal e As System.Windows.Forms.FormClosingEventArgs _
           ) Handles MyBase.FormClosing
        ' Empties this equipment's registry slot and re-enables the main form's Spool button so
        ' another window can be opened.
        formid.fSPOOL(eqid) = Nothing
        fm.btnSpool.Enabled = True
    End Sub

    Private Sub btnQuit_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    Private Sub btnAdd_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnAdd.Click
        Dim c As Integer = Convert.ToInt32(cbStream.Text, 10)
        Dim f As Integer = Convert.ToInt32(cbFunction.Text, 10)
        ' n is also the next free slot. For example, with 16 slots and n = 16, Add logs "full" and
        ' changes nothing.
        Dim n As Integer = Me.s_f_list(c).f_count
        If n >= Me.s_f_list(c).f_list.Length Then
            OutLog("  !! function list full S=" & c.ToString())
            Return
        End If
        lstFunction.Items.Add(cbFunction.Text)
        Me.s_f_list(c).f_list(n) = f
        Me.s_f_list(c).f_count = Me.s_f_list(c).f_count + 1

        ' Passes the function to req_class at once, so it reaches the DshSpool side even before
        ' Set is pressed.
        req_class.add_func(c, f)
    End Sub

    Private Sub btnRefresh_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnRefresh.Click
        lstFunction.Items.Clear()

        Dim c As Integer = Convert.ToInt32(cbStream.Text, 10)
        For i As Integer = 0 To Me.s_f_list(c).f_count - 1
            lstFunction.Items.Add(Me.s_f_list(c).f_list(i).ToString())
        Next i
    End Sub

    Private Sub btnErase_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnErase.Click
        lstFunction.Items.Clear()

        Dim c As Integer = Convert.ToInt32(cbStream.Text, 10)
        ' Zeroing the count and calling clear_stream empties both copies of the selected stream.
        Me.s_f_list(c).f_count = 0

        req_class.clear_stream(c)
    End Sub

    Private Sub btnSet_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnSet.Click
        Dim c As Integer
        Dim ir As Integer

        c = Convert.ToInt32(cbStream.Text, 10)
        ' Rebuilds the req_class stream from the table, then calls SetSpoolInfo. The log dump at
        ' _RET runs on both paths.
        ir = set_a_stream(c)
        If ir < 0 Then
            OutLog(" !! req_class.set() error")
            GoTo _RET
        End If
        req_class.SetSpoolInfo(c)
        OutLog(" req_class.set() OK")
_RET:
        disp_spool_info(c)
    End Sub

    Private Function set_a_stream(ByVal s As Integer) As Integer
        ' Add has already passed each function to add_func, so re-adding them here without
        ' clear_stream would pass them twice.
        req_class.clear_stream(s)
        Dim n As Integer = Me.s_f_list(s).f_count
        If n > 0 Then
            For i As Integer = 0 To n - 1
                req_class.add_func(s, s_f_list(s).f_list(i))
                OutLog("** f = " + s_f_list(s).f_list(i).ToString())
            Next i
        End If
        Return (0)
    End Function

    Private Sub btnGet_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnGet.Click
        Dim c As Integer
        Dim ir As Integer
        Dim f_list(0 To 127) As Integer

        c = Convert.ToInt32(cbStream.Text, 10)
        ir = get_a_stream(c)
        If ir < 0 Then
            OutLog(" !! req_class.get() error ")
            GoTo _RET
        End If

        OutLog(" req_class.get() OK")
        ' Redraws the list from the table that was just copied, then logs what req_class reports.
        btnRefresh_Click(sender, e)
        disp_spool_info(c)
_RET:
    End Sub

    Private Function get_a_stream(ByVal s As Integer) As Integer
        ' A 128-slot scratch buffer receives the entries. A negative count leaves the table
        ' untouched, while 0 empties the stream.
        Dim f_list(0 To 127) As Integer
        Dim n As Integer

        n = req_class.GetSpoolInfo(s, f_list)
        If n < 0 Then
            Return (-1)
        End If
        Me.s_f_list(s).f_count = n
        If n > 0 Then
            For i As Integer = 0 To n - 1
                Me.s_f_list(s).f_list(i) = f_list(i)
            Next i
        End If
        Return (0)
    End Function

    Private Sub disp_spool_info(ByVal s As Integer)
        Dim f_list(0 To 127) As Integer
        Dim n As Integer

        ' Reads req_class directly rather than the table, so the log shows the DshSpool side.
        n = req_class.GetSpoolInfo(s, f_list)
        If n < 0 Then
            OutLog("----- S" + s.ToString() + " - none")
            GoTo _RET
        End If

        OutLog("----- S" + s.ToString() + " - Spool info -----")
        OutLog(" f count = " + n.ToString())
        If n > 0 Then
            For i As Integer = 0 To n - 1
                OutLog(" " + i.ToString() + ". " + f_list(i).ToString())
            Next i
        End If
_RET:
        OutLog("")
    End Sub

    Private Sub btnSetAll_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnSetAll.Click
        ' The loop selects each stream in turn so it can read the number from the combo's text,
        ' and sets each one as Set does. The user's selection is restored afterwards.
        Dim w_sel As Integer = cbStream.SelectedIndex

        For i As Integer = 0 To cbStream.Items.Count - 1
            cbStream.SelectedIndex = i
            Dim s As Integer = Convert.ToInt32(cbStream.Text, 10)
            set_a_stream(s)
            req_class.SetSpoolInfo(s)
        Next i

        cbStream.SelectedIndex = w_sel
    End Sub

    Private Sub btnGetAll_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnGetAll.Click
        Dim w_sel As Integer = cbStream.SelectedIndex

        ' Copies every stream listed in the combo into the table. Return values are ignored, and
        ' the list box is not redrawn.
        For i As Integer = 0 To cbStream.Items.Count - 1
            cbStream.SelectedIndex = i
            get_a_stream(Convert.ToInt32(cbStream.Text, 10))
        Next i

        cbStream.SelectedIndex = w_sel
    End Sub

    Private Sub btnReset_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnReset.Click
        Dim c As Integer = Convert.ToInt32(cbStream.Text, 10)
        ' Resets only the selected stream. The argumentless reset below is used for all streams.
        req_class.reset(c)
        Me.s_f_list(c).f_count = 0
        OutLog(" req_class.reset() S=" + c.ToString())

        '<all s/f display>
        btnRefresh_Click(sender, e)
    End Sub

    Private Sub btnResetAll_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnResetAll.Click
        req_class.reset()
        Dim w_sel As Integer = cbStream.SelectedIndex
        For i As Integer = 0 To cbStream.Items.Count - 1
            cbStream.SelectedIndex = i
            ' Zeroes the table count only for streams listed in the combo. Any other stream keeps
            ' its count.
            Me.s_f_list(Convert.ToInt32(cbStream.Text, 10)).f_count = 0
        Next i

        cbStream.SelectedIndex = w_sel

        '<all s/f display>
        btnRefresh_Click(sender, e)
    End Sub

    Private Sub btnResetInfo_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnResetInfo.Click
        ' Convert.ToInt32 without a base throws on empty or non-numeric text.
        w_count = Convert.ToInt32(txtScount.Text)
        send_class = New PrilavelSpoolSend
    End Sub

    Private Sub btnAddInfo_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnAddInfo.Click
        Dim s As Integer
        s = Convert.ToInt32(cbStream.Text, 10)
        ' Passes the count with the whole array, so only the first f_count entries of the selected
        ' stream are meaningful.
        send_class.add_list(s, s_f_list(s).f_count, s_f_list(s).f_list)
        OutLog(" stream S" + s.ToString() + " set OK")
    End Sub

    Private Sub btnS2F43_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnS2F43.Click
        Dim ir As Integer

        '<add_send display>
        disp_spool.disp_DshSpoolSend(send_class)

        ' Built from whatever send_class has collected since the last Reset Info.
        Dim s2f43_class As New PrilavelS2F43Send(eqid, send_class)
        rsp_class = New DshSpoolRsp
        ' 243 is passed as upara, and the callback logs it back to identify this request.
        ir = s2f43_class.send_s2f43(rsp_class, cback_s2f43, 243)
        OutLog(" s2f43_class.send ei = " + ir.ToString())
    End Sub


    '***********************************************************
    '   callback_S2F43
    '***********************************************************
    Private Shared cback_s2f43 As New PrilavelCallback.callback_s2f43(AddressOf callback_S2F43)
    ''' <summary>
    ''' Logs the status and upara. It displays the response only when end_status is 0, and disposes
    ''' errinfo on every path.
    ''' </summary>
    Private Shared Function callback_S2F43(ByVal eqid As Integer, ByVal end_status As Integer, ByRef errinfo As ObdeLia.DshSpoolRsp, ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S2F43 Callback() end_status = " + end_status.ToString() + vbLf)
        DshLog.log(" upara = " + upara.ToString() + vbLf)
        If end_status = 0 Then
            disp_spool.disp_DshSpoolRsp(errinfo)
        End If
        errinfo.Dispose()
        Return (0)
    End Function


    ''' <summary>
    ''' Passed to send_s6f23. The callback's ByRef rsda parameter shadows this field inside the
    ''' callback.
    ''' </summary>
    Private Shared rsda As Integer
    Private Sub btnS6F23_Click( _
           ByVal sender As System.Object, _
           ByVal e As System.EventArgs _
           ) Handles btnS6F23.Click
        Dim ir As Integer

        ' The combo's index, not its text, is the value sent, so the order of its items sets the
        ' codes.
        Dim rdc As Integer = cbRsdc.SelectedIndex
        Dim s6f23_class As New PrilavelS6F23Send(eqid, rdc)
        ' 623 is passed as upara and is echoed in the callback's log.
        ir = s6f23_class.send_s6f23(rsda, cback_s6f23, 623)
    End Sub

    '***********************************************************
    '   callback_S6F23
    '***********************************************************
    Private Shared cback_s6f23 As New PrilavelCallback.callback_s6f23(AddressOf callback_S6F23)
    ''' <summary>
    ''' Logs the end status and upara on every call, and logs rsda only when end_status is 0.
    ''' </summary>
    Private Shared Function callback_S6F23(ByVal eqid As Integer, ByVal end_status As Integer, ByRef rsda As Integer, ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S6F23 Callback() end_status = " + end_status.ToString() + vbLf)
        DshLog.log(" upara = " + upara.ToString() + vbLf)
        If end_status = 0 Then
            DshLog.log("----- Request Spooled Data S6F23 response -----")
            DshLog.log(" rsda = " + rsda.ToString())
        End If
        Return (0)
    End Function
End Class
