''' <summary>
''' A form for one equipment id that drives an ObdeLia.DshSubst substrate record: it lists,
''' allocates, reads, stores and deletes substrate ids, reads and writes single attributes, and
''' manages a location history, logging each library return code through OutLog. On load it creates
''' a placeholder DshSubst, fills the id combo from the library and fills the fixed state and
''' location combos, then seeds the history fields. Set Info builds a new DshSubst for the selected
''' id, copies every control value into it with init_set, then calls set(). The per-item Set and Get
''' buttons, and the history buttons, act on whichever obj_info is current. Closing clears this
''' form's slot in formid.fSUBST and re-enables the main form's substrate button.
''' </summary>
Public Class formSUBST
    ''' <summary>
    ''' Passed to every DshSubst constructor and used as the index into formid.fSUBST on close, so
    ''' it must be assigned before the form is shown and Load runs.
    ''' </summary>
    Public eqid As Integer 'Equipment ID
    ''' <summary>
    ''' Taken from formid.fm at load; its position places this form, and its btnSubst is re-enabled
    ''' when this form closes.
    ''' </summary>
    Dim fm As formMain

    ''' <summary>
    ''' Number of valid leading entries in id_list and name_list after the last get_id_list call;
    ''' entries past it are left over from earlier calls.
    ''' </summary>
    Dim id_count As Integer
    ''' <summary>
    ''' Passed to get_id_list as the capacity of both arrays, so a call never returns more than 256
    ''' ids.
    ''' </summary>
    Const MAX_ID As Integer = 256
    Dim id_list(MAX_ID - 1) As String
    ''' <summary>
    ''' Filled alongside id_list by get_id_list but not read anywhere in this form.
    ''' </summary>
    Dim name_list(MAX_ID - 1) As String
    ''' <summary>
    ''' Replaced by btnSetInfo_Click with an object for the selected id; every other handler works
    ''' on the current instance, which is the " " placeholder until Set Info is first pressed.
    ''' </summary>
    Dim obj_info As ObdeLia.DshSubst

    Public Sub New()

        InitializeComponent()

        ' Wired here rather than with Handles, after InitializeComponent has created the button;
        ' without this line the add-history button would do nothing.
        AddHandler btnAddLocHist.Click, AddressOf btnAddLocHist_Click

    End Sub

    Private Sub formSUBST_Load(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                               Handles Me.Load

        ' The form is placed at the top of the screen, flush against the main form's right edge:
        ' with the main form at Left 100 and Width 800, this form's Left becomes 900.
        fm = formid.fm
        Me.Top = 0
        Me.Left = (fm.Left + fm.Width)

        ' A placeholder id of one space gives the per-item and history buttons an object to work
        ' on before any id is chosen.
        obj_info = New ObdeLia.DshSubst(eqid, " ")

        'サブストリレートID
        Call setup_list()

        'stateリスト
        Call setup_state_list()

        'LocHistに時刻を設定
        Call txtHLocId_DoubleClick(sender, e)
        ' These helpers have no Handles clause and are called directly to prefill the history
        ' fields. They run after setup_state_list because that method sets cbHLocId to LOC-2;
        ' txtHLocId_DoubleClick then overwrites the text with LOCID-n. In the opposite order the
        ' LOCID text would be lost.
        Call txtTimeIn_DoubleClick(sender, e)
        Call txtTimeOut_DoubleClick(sender, e)

    End Sub

    Private Sub formSUBST_FormClosing(ByVal sender As Object, _
                                      ByVal e As FormClosingEventArgs) _
                                      Handles Me.FormClosing

        'フォームのインスタンスをクリア
        formid.fSUBST(eqid) = Nothing

        ' Lets the main form open a substrate form again once this one is gone.
        fm.btnSubst.Enabled = True

    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) _
                              Handles btnQuit.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the id combo from the library's current id list. With no ids the combo shows "----"
    ''' and has nothing selected; otherwise the first id is selected.
    ''' </summary>
    Private Sub setup_list()

        'Substパラメータ・リストの取得
        id_count = obj_info.get_id_list(id_list, name_list, MAX_ID)

        'サブストリレートID設定用リスト
        Me.cbId.Items.Clear()
        Me.cbId.Text = "----"
        If (id_count > 0) Then
            For i As Integer = 0 To (id_count - 1)
                Me.cbId.Items.Add(id_list(i))
            Next
            Me.cbId.SelectedIndex = 0
        End If

    End Sub

    '###############################################################################################
    '画面へのログ出力
    Private Sub OutLog(ByVal str As String)
        ' Each log call appends a line feed, so a caller that already ends its text with Lf
        ' produces an empty line after it.
        DshLog.log(str & ControlChars.Lf)
    End Sub


    '###############################################################################################
    Private Sub disp_obj_info()

        '登録データ内容の表示
        Call disp_substrate_info.disp_DshSubst(obj_info)

        ' Writes a bare line feed to separate the displayed record from the next log output.
        Call OutLog("")

    End Sub


    '###############################################################################################
    '新規基板情報のAllocate処理イベント
    Private Sub btnAlloc_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                               Handles btnAlloc.Click

        Dim newId As String = ""

        ' Only a return of 0 leads to allocation. The id entered in the dialog, prefilled with
        ' SUBSTID001, is then read back from newId.
        Dim ei As Integer = dlg_id.DlgBox("Allocate SUBSTID ", _
                                   "AllocateするSUBSTIDを入力してください。", _
                                   "SUBSTID001", _
                                   newId)
        If (ei = 0) Then
            'データ・アイテムを新規登録(Allocate)
            ei = obj_info.alloc_id(newId)
            ' The return code is logged whether or not allocation succeeded; the list is refreshed
            ' either way.
            Call OutLog(" obj_info.alloc_id() ei = " & ei.ToString())

            ' Rebuilds the combo so it includes the new id, and the loop below selects it. If the
            ' id is not in the list, for example because allocation failed, the combo keeps the
            ' first id chosen by setup_list.
            Call setup_list()

            For i = 0 To (id_count - 1)
                If (id_list(i) = newId) Then
                    Me.cbId.SelectedIndex = i
                    Exit For
                End If
            Next
        End If

    End Sub

    'サブストリレートID一覧の取得イベント
    Private Sub btnGetList_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles btnGetList.Click

        ' Each id is logged with its zero-based index padded to width 3 by LeftPad. Every line
        ' carries its own Lf plus the one OutLog adds, so the ids are separated by blank lines.
        id_count = obj_info.get_id_list(id_list, name_list, MAX_ID)
        Call OutLog(" GetList() id_count = " & id_count.ToString())

        For i = 0 To (id_count - 1)
            Call OutLog(" " & ObdeLia.DshLib.LeftPad(i.ToString(), 3) & ". = " & id_list(i) & ControlChars.Lf)
        Next

        ' setup_list queries the library again and rebuilds the combo from that second result.
        Call setup_list()

    End Sub

    '###############################################################################################
    'ユーザーが入力した情報を登録するイベント
    Private Sub btnSetInfo_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles btnSetInfo.Click

        '選択中のサブストリレートID用のオブジェクトを生成
        obj_info = New ObdeLia.DshSubst(eqid, Me.cbId.Text)

        ' Order matters: a fresh object is created, init_set fills it from the controls, and only
        ' then does set() store it. Without init_set, set() would store the fresh object's own
        ' contents.
        Call setup_subst_info()

        'データ・アイテムの登録(新規にAllocateされている場合は更新)
        Dim ei As Integer = obj_info.set()
        Call OutLog(" obj_info.set() ei=" & ei.ToString())

        'バリューの内容表示
        Call disp_obj_info()

    End Sub

    'サブストリレートID別の情報取得イベント
    Private Sub btnGetInfo_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles btnGetInfo.Click

        'データ・アイテムの取得
        Dim ei As Integer = obj_info.get(Me.cbId.Text)
        ' Always logs the return code; the record is displayed only when the get succeeds with 0.
        Call OutLog(" obj_info.get() ei=" & ei.ToString())

        If (ei = 0) Then
            Call disp_obj_info()
        End If

    End Sub

    'サブストリレートID別の情報を削除する為のイベント
    Private Sub btnDelIno_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles btnDelIno.Click

        'データ・アイテムの削除
        Dim ei As Integer = obj_info.delete(Me.cbId.Text)
        ' Deletes by the combo's text, then refreshes the combo. obj_info itself is not replaced,
        ' so later per-item reads still use the same instance.
        Call OutLog(" obj_info.delete() ei=" & ei.ToString())

        Call setup_list()

    End Sub

    '###############################################################################################
    '各アイテムの設定イベント
    Private Sub btnSetAcqID_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles btnSetAcqID.Click

        ' The per-item Set buttons change only the in-memory obj_info and store nothing. Set Info
        ' later creates a new object from the controls, so these writes are not carried into it.
        obj_info.acquired_id = txtAcqID.Text
        Call OutLog(" obj_info.acquired_id(set) = " & obj_info.acquired_id)

    End Sub

    Private Sub btnGetAcqID_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles btnGetAcqID.Click

        Call OutLog(" obj_info.acquired_id(get) = " & obj_info.acquired_id)

    End Sub

    Private Sub btnSetLotId_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles btnSetLotId.Click

        obj_info.lot_id = txtLotId.Text
        Call OutLog(" obj_info.lot_id(set) = " & obj_info.lot_id)

    End Sub


    Private Sub btnGetLotId_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles btnGetLotId.Click

        Call OutLog(" obj_info.lot_id(get) = " & obj_info.lot_id)

    End Sub


    Private Sub btnSetLocId_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles btnSetLocId.Click

        ' Takes the combo's text, so a typed value is used as well as one picked from the LOC-0 to
        ' LOC-9 list.
        obj_info.location = cbSubstLoc.Text
        Call OutLog(" obj_info.location(set) = " & obj_info.location)

    End Sub

    Private Sub btnGetLocId_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles btnGetLocId.Click

        Call OutLog(" obj_info.location(get) = " & obj_info.location)

    End Sub

    Private Sub btnSetSource_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles btnSetSource.Click

        obj_info.source = cbSource.Text
        Call OutLog(" obj_info.source(set) = " & obj_info.source)

    End Sub

    Private Sub btnGetSource_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles btnGetSource.Click

        Call OutLog(" obj_info.source(get) = " & obj_info.source)

    End Sub

    Private Sub btnSetDest_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles btnSetDest.Click

        obj_info.destination = cbDest.Text
        Call OutLog(" obj_info.destination(set) = " & obj_info.destination)

    End Sub

    Private Sub btnGetDest_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles btnGetDest.Click

        Call OutLog(" obj_info.destination(get) = " & obj_info.destination)

    End Sub

    Private Sub btnSetBatchLoc_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles btnSetBatchLoc.Click

        obj_info.batch_location = txtBatchLocID.Text
        Call OutLog(" obj_info.batch_location(set) = " & obj_info.batch_location)

    End Sub

    Private Sub btnGetBatchLoc_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles btnGetBatchLoc.Click

        Call OutLog(" obj_info.batch_location(get) = " & obj_info.batch_location)

    End Sub

    Private Sub btnSetPosInBat_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles btnSetPosInBat.Click

        ' Position in batch is passed as the box's raw text, with no numeric check here.
        obj_info.pos_in_batch = txtPosInBatch.Text
        Call OutLog(" obj_info.pos_in_batch(set) = " & obj_info.pos_in_batch)

    End Sub

    Private Sub btnGetPosInBat_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles btnGetPosInBat.Click

        Call OutLog(" obj_info.pos_in_batch(get) = " & obj_info.pos_in_batch)

    End Sub

    Private Sub btnSetState_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles btnSetState.Click

        ' The stored integer is the combo index, so it follows the item order in setup_state_list:
        ' AtDestination gives 2. If nothing is selected the value is -1.
        obj_info.state = Me.cbStatus.SelectedIndex
        Call OutLog(" obj_info.state(set) = " & obj_info.state.ToString())

    End Sub

    Private Sub btnGetState_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles btnGetState.Click

        Call OutLog(" obj_info.state(get) = " & obj_info.state.ToString())

    End Sub

    Private Sub btnSetIdStatus_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles btnSetIdStatus.Click

        ' The index maps to the cbIdStatus order: NotConfirmed 0, WaitingForHost 1, Confirmed 2,
        ' ConfirmationFailed 3.
        obj_info.id_status = Me.cbIdStatus.SelectedIndex
        Call OutLog(" obj_info.id_status(set) = " & obj_info.id_status.ToString())

    End Sub

    Private Sub btnGetIdStatus_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles btnGetIdStatus.Click

        Call OutLog(" obj_info.id_status(get) = " & obj_info.id_status.ToString())

    End Sub

    Private Sub btnSetMateStat_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles btnSetMateStat.Click

        obj_info.material_status = Me.cbMaterialStatus.SelectedIndex
        Call OutLog(" obj_info.material_status(set) = " & obj_info.material_status.ToString())

    End Sub

    Private Sub btnGetMateStat_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles btnGetMateStat.Click

        Call OutLog(" obj_info.material_status(get) = " & obj_info.material_status.ToString())

    End Sub

    Private Sub btnSetProcState_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles btnSetProcState.Click

        ' The index maps to cbProcState order, for example Aborted 3 and Lost 6.
        obj_info.proc_state = Me.cbProcState.SelectedIndex
        Call OutLog(" obj_info.proc_state(set) = " & obj_info.proc_state.ToString())

    End Sub

    Private Sub btnGetProcState_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles btnGetProcState.Click

        Call OutLog(" obj_info.proc_state(get) = " & obj_info.proc_state.ToString())

    End Sub

    Private Sub btnSetLocStat_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles btnSetLocStat.Click

        obj_info.loc_state = Me.cbLocState.SelectedIndex
        Call OutLog(" obj_info.loc_state(set) = " & obj_info.loc_state.ToString())

    End Sub

    Private Sub btnGetLocStat_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles btnGetLocStat.Click

        Call OutLog(" obj_info.loc_state(get) = " & obj_info.loc_state.ToString())

    End Sub

    Private Sub btnSetType_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles btnSetType.Click

        ' The index maps to cbType order: Wafer 0, FlatPanel 1, CD 2, Mask 3.
        obj_info.type = Me.cbType.SelectedIndex
        Call OutLog(" obj_info.type(set) = " & obj_info.type.ToString())

    End Sub

    Private Sub btnGetType_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles btnGetType.Click

        Call OutLog(" obj_info.type(get) = " & obj_info.type.ToString())

    End Sub

    Private Sub btnSetUsage_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles btnSetUsage.Click

        obj_info.usage = Me.cbUsage.SelectedIndex
        Call OutLog(" obj_info.usage(set) = " & obj_info.usage.ToString())

    End Sub

    Private Sub btnGetUsage_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles btnGetUsage.Click

        Call OutLog(" obj_info.usage(get) = " & obj_info.usage.ToString())

    End Sub

    Private Sub btnResetLocHist_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles btnResetLocHist.Click

        ' Clears the history of the current object only; nothing is stored until Set Info calls
        ' set().
        obj_info.clear_hist()

    End Sub

    Private Sub btnGetLocHist_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles btnGetLocHist.Click

        ' Displays the current object's history entries, followed by a separating blank log line.
        Call disp_substrate_info.disp_DshLocHist(obj_info)

        Call OutLog("")

    End Sub

    ''' <summary>
    ''' Joined by AddHandler in New: appends cbHLocId, TimeIn and TimeOut to the location history.
    ''' </summary>
    Private Sub btnAddLocHist_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs)

        ' Sends the three texts as entered, with no format check on the times; the return code is
        ' only logged.
        Dim ei As Integer = obj_info.add_hist(cbHLocId.Text, txtTimeIn.Text, txtTimeOut.Text)
        Call OutLog(" obj_info.add_hist() ei = " & ei.ToString())

    End Sub

    Private Sub btnGetHistCount_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles btnGetHistCount.Click

        ' Reports the history count held by the current object, which add_hist and clear_hist
        ' change.
        Call OutLog(" obj_info.hist_count = " & obj_info.hist_count.ToString())

    End Sub

    Private Sub txtTimeIn_DoubleClick(ByVal sender As Object, _
                                      ByVal e As System.EventArgs)

        ' A throwaway DshLocHist is created only to call GetTime; this version is invoked from
        ' Load rather than from the DoubleClick event.
        Dim obj_lochist = New ObdeLia.DshLocHist()

        txtTimeIn.Text = obj_lochist.GetTime()

    End Sub

    Private Sub txtTimeOut_DoubleClick(ByVal sender As Object, _
                                       ByVal e As System.EventArgs)

        Dim obj_lochist = New ObdeLia.DshLocHist()

        txtTimeOut.Text = obj_lochist.GetTime()

    End Sub

    ''' <summary>
    ''' Shared, so the counter is common to every formSUBST instance in the process. If two
    ''' equipment forms are opened, the first gets LOCID-1 and the second LOCID-2.
    ''' </summary>
    Private Shared loc_no As Integer = 0

    Private Sub txtHLocId_DoubleClick(ByVal sender As Object, _
                                      ByVal e As System.EventArgs)

        loc_no += 1
        ' The counter is incremented before use, so the first generated id is LOCID-1.
        cbHLocId.Text = "LOCID-" & loc_no.ToString()

    End Sub

    Private Sub setup_subst_info()

        ' SUBST ID
        Dim log_meas_id As String = CStr(txtAcqID.Text)
        ' The controls are read into locals here; combo values are indexes, and -1 means nothing
        ' is selected.
        Dim wafer_lot_id As String = CStr(txtLotId.Text)
        Dim location_id As String = CStr(cbSubstLoc.Text)
        Dim source_loc As String = CStr(cbSource.Text)
        Dim dest_loc As String = CStr(cbDest.Text)
        Dim batch_loc As String = CStr(txtBatchLocID.Text)
        Dim pos_in_batch As String = CStr(txtPosInBatch.Text)
        Dim state As Integer = CInt(cbStatus.SelectedIndex)
        Dim material_status As Integer = CInt(cbMaterialStatus.SelectedIndex)
        Dim proc_state As Integer = CInt(cbProcState.SelectedIndex)
        Dim loc_state As Integer = CInt(cbLocState.SelectedIndex)
        Dim usage As Integer = CInt(cbUsage.SelectedIndex)
        Dim subst_type As Integer = CInt(cbType.SelectedIndex)
        Dim id_status As Integer = CInt(cbIdStatus.SelectedIndex)

        ' Arguments are positional and do not follow the order of the locals above: id_status
        ' comes before material_status, and state after proc_state. Any reordering must match
        ' init_set's parameters.
        Call obj_info.init_set(cbId.Text, log_meas_id, wafer_lot_id, _
                    location_id, _
                    source_loc, dest_loc, batch_loc, _
                    pos_in_batch, _
                    id_status, material_status, proc_state, state, loc_state, _
                    usage, subst_type)

    End Sub

    'State関連のリストボックス・セットアップ
    Private Sub setup_state_list()

        'サブストの状態リスト
        Me.cbStatus.Items.Clear()
        ' The item order defines the integer written for state, from AtSource 0 to AtDestination
        ' 2. Inserting an item here shifts every later value.
        Me.cbStatus.Items.Add("AtSource")
        Me.cbStatus.Items.Add("AtWork")
        Me.cbStatus.Items.Add("AtDestination")
        Me.cbStatus.SelectedIndex = 0

        '適用材料状態　リスト (現時点で未定)
        Me.cbMaterialStatus.Items.Clear()
        ' The three placeholder entries give material_status the values 0 to 2.
        Me.cbMaterialStatus.Items.Add("State-0")
        Me.cbMaterialStatus.Items.Add("State-1")
        Me.cbMaterialStatus.Items.Add("State-2")
        Me.cbMaterialStatus.SelectedIndex = 0

        '処理状態　リスト
        Me.cbProcState.Items.Clear()
        Me.cbProcState.Items.Add("NeedsProcessing")
        Me.cbProcState.Items.Add("InProcess")
        Me.cbProcState.Items.Add("Processed")
        Me.cbProcState.Items.Add("Aborted")
        Me.cbProcState.Items.Add("Stopped")
        Me.cbProcState.Items.Add("Rejected")
        Me.cbProcState.Items.Add("Lost")
        Me.cbProcState.SelectedIndex = 0

        'ロケーション状態　リスト
        Me.cbLocState.Items.Clear()
        Me.cbLocState.Items.Add("Unoccupied")
        Me.cbLocState.Items.Add("Occupied")
        Me.cbLocState.SelectedIndex = 0

        '用途　リスト
        Me.cbUsage.Items.Clear()
        Me.cbUsage.Items.Add("Product")
        Me.cbUsage.Items.Add("Test")
        Me.cbUsage.Items.Add("Filler")
        Me.cbUsage.SelectedIndex = 0

        'サブストレートのID種類　リスト
        Me.cbType.Items.Clear()
        Me.cbType.Items.Add("Wafer")
        Me.cbType.Items.Add("FlatPanel")
        Me.cbType.Items.Add("CD")
        Me.cbType.Items.Add("Mask")
        Me.cbType.SelectedIndex = 0

        'サブストレートのID状態　リスト
        Me.cbIdStatus.Items.Clear()
        Me.cbIdStatus.Items.Add("NotConfirmed")
        Me.cbIdStatus.Items.Add("WaitingForHost")
        Me.cbIdStatus.Items.Add("Confirmed")
        Me.cbIdStatus.Items.Add("ConfirmationFailed")
        Me.cbIdStatus.SelectedIndex = 0

        'サブストレートの位置　リスト
        Me.cbSubstLoc.Items.Clear()
        ' Adds LOC-0 through LOC-9; index 2 makes LOC-2 the default substrate location.
        For i As Integer = 0 To 9
            Me.cbSubstLoc.Items.Add("LOC-" & i.ToString())
        Next
        Me.cbSubstLoc.SelectedIndex = 2

        'サブストレートのhist位置　リスト
        Me.cbHLocId.Items.Clear()
        For i As Integer = 0 To 9
            Me.cbHLocId.Items.Add("LOC-" & i.ToString())
        Next
        ' This default is overwritten at load by the LOCID text from txtHLocId_DoubleClick.
        Me.cbHLocId.SelectedIndex = 2

        'サブストレートの移動元　リスト
        Me.cbSource.Items.Clear()
        For i As Integer = 0 To 9
            Me.cbSource.Items.Add("LOC-" & i.ToString())
        Next
        ' Source defaults to LOC-0 and destination to LOC-3, so a first Set Info describes a move
        ' between different locations.
        Me.cbSource.SelectedIndex = 0

        'サブストレートの移動先　リスト
        Me.cbDest.Items.Clear()
        For i As Integer = 0 To 9
            Me.cbDest.Items.Add("LOC-" & i.ToString())
        Next
        Me.cbDest.SelectedIndex = 3

    End Sub

    '#################################################################################


    Private Function get_and_set_time() As String

        '時刻を取得する

        Dim loc_hist = New ObdeLia.DshLocHist()

        ' Returns the time text from a fresh DshLocHist and sets nothing itself; each caller
        ' assigns the result to its own box.
        Return loc_hist.GetTime()

    End Function

    Private Sub btnUpdateIn_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles btnUpdateIn.Click

        ' Refreshes the entry time from the button, as a double-click on the box does.
        txtTimeIn.Text = get_and_set_time()

    End Sub

    Private Sub btnUpdateOut_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles btnUpdateOut.Click

        txtTimeOut.Text = get_and_set_time()

    End Sub

    Private Sub txtTimeIn_DoubleClick_1(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) _
                                        Handles txtTimeIn.DoubleClick

        ' This is the handler wired to the box's DoubleClick event; txtTimeIn_DoubleClick, without
        ' the suffix, is only called from Load.
        txtTimeIn.Text = get_and_set_time()

    End Sub

    Private Sub txtTimeOut_DoubleClick_1(ByVal sender As System.Object, _
                                         ByVal e As System.EventArgs) _
                                         Handles txtTimeOut.DoubleClick

        ' Wired to the exit-time box's DoubleClick, so each double-click replaces the text with a
        ' new time.
        txtTimeOut.Text = get_and_set_time()

    End Sub

End Class
