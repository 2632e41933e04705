' Lets an operator define, store, read back, delete and send trace settings for one equipment,
' identified by eqid, through an ObdeLia.PrilavelTrace object created when the form loads.
' setup_list fills the trace-ID combo from trace_class and the SV combo from sv_info, using fixed
' 256-slot arrays whose indexes match the combo indexes, so handlers map SelectedIndex straight
' back into those arrays. Changing the selected trace ID reloads its stored values into the text
' boxes and SV lists through refresh_val. set_trinfo validates the text boxes and copies them into
' trace_class, and both Set and the S2F23 send depend on it succeeding. Results are reported only
' through DshLog.
Imports ObdeLia.DshLib

Partial Public Class formTRACE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be assigned before the form loads: Load passes it to the DshSV and PrilavelTrace
    ''' constructors, and FormClosing uses it to clear this form's slot in formid.fTRACE.
    ''' </summary>
    Public eqid As Integer
    Private fm As formMain
    Private id_count As Integer
    ''' <summary>
    ''' Passed as the capacity to both get_id_list calls; each array below is declared with upper
    ''' bound MAX_ID - 1, so it holds exactly 256 entries.
    ''' </summary>
    Const MAX_ID As Integer = 256
    Private id_list(MAX_ID - 1) As String
    Private name_list(MAX_ID - 1) As String
    Private trace_class As ObdeLia.PrilavelTrace
    Private sv_info As ObdeLia.DshSV

    Private svid_count As Integer
    Private svid_list(MAX_ID - 1) As UInt32
    Private svname_list(MAX_ID - 1) As String
    ''' <summary>
    ''' Passed by reference to the S2F23 send; its value after the call is written to the log.
    ''' </summary>
    Private tiaack As Integer = 0

    Public Sub New()
        '
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        '
        Me.InitializeComponent()

    End Sub

    Private Sub formTRACE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fm = formid.fm
        Me.Top = 0
        Me.Left = fm.Left + fm.Width
        ' When the main form's ck_equip flag is set, the whole S2F23 group is disabled, so sending
        ' cannot be started from here.
        If fm.ck_equip = True Then gbS2F23.Enabled = False

        ' Starting values shown until a stored trace ID is selected and refresh_val overwrites
        ' them.
        txtDsper.Text = "1000"
        txtDsper_time.Text = "10"
        txtRepgsz.Text = "3"
        txtSvCount.Text = "1"
        txtTotSmp.Text = "9"
        Me.sv_info = New ObdeLia.DshSV(Me.eqid)
        Me.trace_class = New ObdeLia.PrilavelTrace(Me.eqid, " ")
        setup_list()
        If id_count > 0 Then cbId.SelectedIndex = 0

    End Sub

    Private Sub formTRACE_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clearing the slot and re-enabling the main form's Trace button lets the main form open a
        ' fresh instance for this equipment.
        formid.fTRACE(Me.eqid) = Nothing
        Me.fm.btnTrace.Enabled = True
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub setup_list()

        Dim i As Integer
        ' The return value is the number of filled slots; id_list and name_list are parallel, so
        ' index i in each describes the same trace.
        id_count = Me.trace_class.get_id_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        If id_count > 0 Then
            For i = 0 To id_count - 1
                cbId.Items.Add(id_list(i))
            Next
            ' Selecting index 0 raises cbId_SelectedIndexChanged, which loads that ID's stored
            ' values into the fields.
            cbId.SelectedIndex = 0
        Else
            ' With no items the combo's SelectedIndex stays -1, so Set, Get and Delete return
            ' without doing anything.
            cbId.Text = "----"
        End If

        cbSvId.Items.Clear()
        Me.svid_count = Me.sv_info.get_id_list(svid_list, svname_list, MAX_ID)
        If Me.svid_count > 0 Then
            For i = 0 To svid_count - 1
                ' The combo shows names, but its index is also the slot in svid_list that
                ' btnAddSvid_Click reads.
                cbSvId.Items.Add(svname_list(i))
            Next
            cbSvId.SelectedIndex = 0
        Else
            cbSvId.Text = "----"
        End If

    End Sub

    Private Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Private Sub disp_trace_class()
        PrinoRix.disp_trace_info.disp_DshTrace(eqid, trace_class)
        OutLog("")
    End Sub

    Private Sub btnAddSvid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSvid.Click
        Dim sv As Integer = cbSvId.SelectedIndex
        ' lstSvId and lstSvIdName are always changed together, so row n of each describes the same
        ' SV.
        lstSvId.Items.Add(svid_list(sv).ToString)
        lstSvIdName.Items.Add(svname_list(sv))
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        lstSvId.Items.Clear()
        lstSvIdName.Items.Clear()
    End Sub

    Private Sub btnAlloc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlloc.Click
        Dim val As String = ""
        Dim ei As Integer
        Dim i As Integer

        ei = PrinoRix.dlg_id.DlgBox("Allocate TraceId ", "AllocateするTRACEIDを入力してください。", "TRACE1", val)
        ' Only a 0 result proceeds; val is then passed to alloc_id and searched for in the rebuilt
        ' list.
        If ei = 0 Then
            ei = Me.trace_class.alloc_id(val)
            OutLog(" trace_class.alloc_id() ei = " & ei.ToString)
            ' After the lists are rebuilt, the newly allocated ID is selected; if it is not found,
            ' the selection left by setup_list stays.
            setup_list()
            For i = 0 To id_count - 1
                If id_list(i) = val Then
                    cbId.SelectedIndex = i
                    Exit For
                End If
            Next
        End If

    End Sub

    Private Sub btnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSet.Click
        If cbId.SelectedIndex < 0 Then Return
        ' The ID is set first; set_trinfo then clears and refills the parameters, and SetTraceInfo
        ' stores them.
        Me.trace_class.set_id(id_list(cbId.SelectedIndex))

        Dim ei As Integer = set_trinfo()
        If ei <> 0 Then
            Exit Sub
        End If

        ei = Me.trace_class.SetTraceInfo()
        OutLog(" trace_class.set() ei=" & ei.ToString)
        disp_trace_class()

    End Sub

    Private Sub btnGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGet.Click
        If cbId.SelectedIndex < 0 Then Return
        Dim ei As Integer = trace_class.GetTraceInfo(id_list(cbId.SelectedIndex))
        OutLog(" trace_class.get() ei = " & ei.ToString)
        If ei >= 0 Then disp_trace_class()
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        If cbId.SelectedIndex < 0 Then Return
        Dim ei As Integer = Me.trace_class.delete(id_list(cbId.SelectedIndex))
        OutLog(" trace_class.delete() ei = " & ei.ToString)
        setup_list()
    End Sub

    Private Sub btnEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnable.Click
        Dim ei As Integer = Me.trace_class.enable()
        OutLog(" trace_class.enable() ei = " & ei.ToString)
    End Sub

    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        ' Each ID is logged with its index padded to three characters, then setup_list reads the
        ' list again to refresh both combos.
        id_count = Me.trace_class.get_id_list(Me.id_list, Me.name_list, MAX_ID)
        Dim id As Integer
        For id = 0 To id_count - 1
            OutLog(" " & LeftPad(id.ToString(), 3) & ". = " & Me.id_list(id) & vbLf)
        Next
        setup_list()
    End Sub

    Private Function set_trinfo() As Integer
        Dim str As String
        Dim err As Boolean = False
        Dim point As Integer

        ' The clear happens before validation, so a rejected input still leaves trace_class
        ' cleared.
        Me.trace_class.clear()

        If txtDsper_time.Text.Trim = "" Then err = True

        If txtTotSmp.Text.Trim = "" Then err = True
        If txtRepgsz.Text.Trim = "" Then err = True
        If txtSvCount.Text.Trim = "" Then err = True
        If err = True Then
            OutLog(" !!-1 設定した情報を確認してください。")
            Return -1
        End If

        str = txtDsper.Text.Trim()
        ' txtDsper is left-padded with zeros to eight characters, for example "1000" becomes
        ' "00001000"; longer text is kept unchanged.
        Do While str.Length < 8
            str = "0" & str
        Loop

        ' Non-numeric text such as "abc" is refused like a blank field.
        Dim TotSmp, Repgsz, SvCount As Integer
        ' Integer.TryParse accepts surrounding spaces, so the untrimmed text still parses.
        If Not Integer.TryParse(txtTotSmp.Text, TotSmp) OrElse Not Integer.TryParse(txtRepgsz.Text, Repgsz) _
            OrElse Not Integer.TryParse(txtSvCount.Text, SvCount) Then
            OutLog(" !!-1 設定した情報を確認してください。")
            Return -1
        End If

        'エラーチェック
        err = False
        ' Each later failing check overwrites point, so the log shows the last failure; with
        ' TotSmp and SvCount both 0 it reports x=4.
        If TotSmp = 0 Then
            err = True
            point = 2
        End If
        If Repgsz = 0 Then
            err = True
            point = 3
        End If
        If SvCount = 0 Then
            err = True
            point = 4
        End If

        ' For example, SvCount 3 with only 2 rows in lstSvId fails with x=5.
        If SvCount > lstSvId.Items.Count Then
            err = True
            point = 5
        End If
        If err = True Then
            OutLog(" !!-2 設定した情報を確認してください。 x=" & point.ToString)
            Return -1
        End If

        trace_class.set_parameter(str, TotSmp, Repgsz)

        ' Only the first SvCount rows are sent; with 4 rows and SvCount 2, the last two SVIDs are
        ' ignored. Row text came from svid_list values, so Convert.ToUInt32 reads it back as the
        ' same number.
        For point = 0 To SvCount - 1
            Dim w As UInt32 = Convert.ToUInt32(Me.lstSvId.Items(point))
            Me.trace_class.add_svid(w)
        Next point

        Return 0
    End Function

    ''' <summary>
    ''' A single Shared delegate instance is kept in this field and passed to every send.
    ''' </summary>
    Private Shared cback_s2f23 As New ObdeLia.PrilavelCallback.callback_s2f23(AddressOf callback_S2F23)
    Private Shared Function callback_S2F23(ByVal eqid As Integer, ByVal end_status As Integer, _
                                           ByRef tiaack As Integer, ByVal upara As UInt32) As Integer
        DshLog.log(" ! send_info send_S2F23 Callback() end_status = " & end_status.ToString & vbLf)
        DshLog.log(" upara = " & upara.ToString & vbLf)
        ' tiaack is logged only when end_status is 0.
        If end_status = 0 Then
            DshLog.log(" tiaack = " & tiaack.ToString & vbLf)
        End If
        Return 0
    End Function

    Private Sub btnS2F23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F23.Click
        If Not PrinoRix.dlg_id.DlgConfirm("トレース情報送信 [S2F23 Trace Initialize Send]", _
                "トレース情報をEquipmentに送信します。" & vbLf & "よろしいですか。") Then Exit Sub

        ' The confirmation is asked before the selection is checked, so confirming with no trace
        ' ID selected sends nothing.
        If cbId.SelectedIndex < 0 Then Return
        Me.trace_class.set_id(id_list(cbId.SelectedIndex))
        If set_trinfo() <> 0 Then Exit Sub

        Dim send_info As New ObdeLia.PrilavelS2F23Send(eqid)
        send_info.set_info(Me.trace_class)
        ' The result arrives through cback_s2f23.
        Dim ei As Integer = send_info.send(tiaack, cback_s2f23, 223)
        ' The logged tiaack is whatever value the variable holds when send returns.
        OutLog(" send_info.send_S2F23() ei = " & ei.ToString & " tiaack = " & tiaack.ToString)
    End Sub

    Private Sub cbId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbId.SelectedIndexChanged
        refresh_val()
    End Sub

    Private Sub refresh_val()
        ' Skips loading while no trace IDs exist, because there is no slot to index.
        If id_count = 0 Then Exit Sub
        Dim ei As Integer = Me.trace_class.GetTraceInfo(Me.id_list(cbId.SelectedIndex))
        If ei < 0 Then Exit Sub
        ' dsper is copied as stored, so it shows the eight-character zero-padded form that
        ' set_trinfo produced.
        txtDsper.Text = Me.trace_class.dsper
        txtDsper_time.Text = Me.trace_class.dsper_time.ToString
        txtTotSmp.Text = Me.trace_class.total_sample.ToString
        txtRepgsz.Text = Me.trace_class.group_size.ToString
        txtSvCount.Text = Me.trace_class.svid_count.ToString

        lstSvId.Items.Clear()
        lstSvIdName.Items.Clear()
        Dim i As Integer
        For i = 0 To trace_class.svid_count - 1
            Me.lstSvId.Items.Add(Me.trace_class.svid_list(i).ToString)
            ' A temporary DshSV is built for each SVID only to read its name, and it is disposed
            ' right away.
            Dim one As New ObdeLia.DshSV(Me.trace_class.svid_list(i))
            Me.lstSvIdName.Items.Add(one.name)
            one.Dispose()
        Next
    End Sub

End Class
