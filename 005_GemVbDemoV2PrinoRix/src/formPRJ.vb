' A Windows form that manages the project (PRJ) objects of the one equipment whose number is in
' eqid, through the ObdeLia library. setup_list fills fixed-size ID arrays whose order matches the
' combo boxes, so a combo index can be used directly as an array index. set_prj_info builds
' obj_info from the form controls before it is stored. The S16Fx buttons start asynchronous sends
' whose Shared callbacks log and display the reply. A timer repeats the S16F11 send, and the
' shared go_flag lets only one such send be in progress at a time.
#Region "Imports"
Option Explicit On

Imports ObdeLia
Imports ObdeLia.DshCEE
#End Region

Partial Public Class formPRJ
#Region "プロジェクト変数定義"
    ''' <summary>
    ''' Equipment number used by every library object and send on this form; it must be assigned
    ''' before the form loads, because the Load handler reads it.
    ''' </summary>
    Public eqid As Integer

    Private fm As formMain

    ''' <summary>
    ''' Capacity passed to each get_id_list call, so no list holds more than 256 entries.
    ''' </summary>
    Private Const MAX_ID As Integer = 256
    ''' <summary>
    ''' Each count/list/name group is filled by one get_id_list call, and only the first count
    ''' entries are valid.
    ''' </summary>
    Private id_count As Integer
    Private id_list(MAX_ID - 1) As String
    Private name_list(MAX_ID - 1) As String
    Private carid_count As Integer
    Private carid_list(MAX_ID - 1) As String
    Private carname_list(MAX_ID - 1) As String
    Private rcpid_count As Integer
    Private rcpid_list(MAX_ID - 1) As String
    Private rcpname_list(MAX_ID - 1) As String
    Private ceid_count As Integer
    ''' <summary>
    ''' CE IDs are numeric, unlike the other string ID lists; cbCeid shows cename_list while this
    ''' array supplies the value that is sent.
    ''' </summary>
    Private ceid_list(MAX_ID - 1) As UInt32
    Private cename_list(MAX_ID - 1) As String
    ''' <summary>
    ''' The callback delegates are Shared, so every send passes the same delegate instance for the
    ''' whole class, and the callbacks cannot reach the fields of any one form.
    ''' </summary>
    Private Shared cback_s16f5 As PrilavelCallback.callback_s16f5 = AddressOf callback_S16F5
    Private Shared cback_s16f11 As PrilavelCallback.callback_s16f11 = AddressOf callback_S16F11
    Private Shared cback_s16f15 As PrilavelCallback.callback_s16f15 = AddressOf callback_S16F15
    Private Shared cback_s16f17 As PrilavelCallback.callback_s16f17 = AddressOf callback_S16F17
    Private Shared cback_s16f19 As PrilavelCallback.callback_s16f19 = AddressOf callback_S16F19
    Private Shared cback_s16f21 As PrilavelCallback.callback_s16f21 = AddressOf callback_S16F21
    Private obj_info As DshPrj

    ''' <summary>
    ''' Each reply object is created just before its send and kept in a field rather than a local;
    ''' the matching callback disposes the object it is handed.
    ''' </summary>
    Private erinfo5 As DshS16Rsp
    Private erinfo11 As DshS16Rsp
    Private erinfo15 As DshS16MultiPrjRsp
    Private erinfo17 As DshS16MultiPrjRsp
    Private list19 As DshPrjStateList

    ''' <summary>
    ''' Passed to the S16F21 send; the callback logs the count it receives instead of reading this
    ''' field.
    ''' </summary>
    Private prj_space As Integer = 0
#End Region

    ' コンストラクタ
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()
    End Sub

    ' フォームロード
    Private Sub formPRJ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The main form comes from formid, and the new form is placed to its right at the top of
        ' the screen.
        fm = formid.fm

        Me.Top = 0
        Me.Left = formid.fm.Left + formid.fm.Width

        ' When the main form's ck_equip is set, the gbS16Fx and gbS16F5 groups are disabled, so
        ' those sends cannot be started from here.
        If fm.ck_equip = True Then
            gbS16Fx.Enabled = False
            gbS16F5.Enabled = False
        End If

        ' An empty DshPrj for this equipment serves only for list queries and state access until
        ' Set Info replaces it.
        obj_info = New DshPrj(eqid)
        setup_list()
        setup_state_list()

        ' Setting index 0 raises cbMF_SelectedIndexChanged, which enables the carrier controls and
        ' disables the material ones.
        cbMF.SelectedIndex = 0
        cbCount.SelectedIndex = 0
    End Sub

    ' フォームクローズ
    Private Sub formPRJ_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clears this equipment's slot in formid and re-enables the main form's PRJ button, so
        ' another PRJ form can be opened for it.
        formid.fPRJ(eqid) = Nothing
        formid.fm.btnPrj.Enabled = True
    End Sub

    ' Quitボタン処理
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    ' PRJオブジェクト更新
    Private Sub setup_list()
        Dim car_info As DshCar
        Dim ce_info As DshCE
        Dim rcp_info As DshRecipe
        Dim i As Integer

        ' Each of the four lists is read again from the library and its combo is rebuilt; with no
        ' entries the combo shows "----" and has no selection (SelectedIndex -1), which is the
        ' case the handlers guard against.
        id_count = obj_info.get_id_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        cbId.Text = "----"
        If id_count > 0 Then
            For i = 0 To id_count - 1
                cbId.Items.Add(id_list(i))
            Next
            cbId.SelectedIndex = 0
        End If

        car_info = New DshCar(eqid)
        carid_count = car_info.get_id_list(carid_list, carname_list, MAX_ID)
        cbCarid.Items.Clear()
        cbCarid.Text = "----"
        If carid_count > 0 Then
            For i = 0 To carid_count - 1
                cbCarid.Items.Add(carid_list(i))
            Next
            cbCarid.SelectedIndex = 0
        End If

        rcp_info = New DshRecipe(eqid)
        rcpid_count = rcp_info.get_id_list(rcpid_list, rcpname_list, MAX_ID)
        cbRcpid.Items.Clear()
        cbRcpid.Text = "----"
        If rcpid_count > 0 Then
            For i = 0 To rcpid_count - 1
                cbRcpid.Items.Add(rcpid_list(i))
            Next
            cbRcpid.SelectedIndex = 0
        End If

        ' The CE combo lists names instead of IDs and gets no "----" placeholder; its item order
        ' still matches ceid_list.
        ce_info = New DshCE(eqid, 0)
        ceid_count = ce_info.get_id_list(ceid_list, cename_list, MAX_ID)
        cbCeid.Items.Clear()
        If ceid_count > 0 Then
            For i = 0 To ceid_count - 1
                cbCeid.Items.Add(cename_list(i))
            Next
            cbCeid.SelectedIndex = 0
        End If
    End Sub

    ' ログメッセージ出力処理
    Private Sub OutLog(ByVal str As String)
        ' Every log entry ends with a line feed (Chr(10)), so an empty call writes a blank line.
        DshLog.log(str & Chr(10))
    End Sub

#Region "状態アクションボタンイベント処理関連"
    ' PRJオブジェクトの情報欄内容を表示する
    Private Sub disp_obj_info()
        ' Shows whatever obj_info currently holds, followed by a blank log line as a separator.
        disp_prj_info.disp_DshPrj(obj_info)
        OutLog("")
    End Sub

    Private Sub btnAlloc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlloc.Click
        Dim ret As Integer
        Dim in_id As String = ""

        ' A return of 0 is the only result that goes on to allocate; "PRJID001" is the default
        ' offered in the dialog.
        ret = dlg_id.DlgBox("Allocate PRJID ", "AllocateするPRJIDを入力してください。", "PRJID001", in_id)
        If ret = 0 Then
            ret = obj_info.alloc_id(in_id)
            OutLog(" obj_info.alloc_id() ei = " & ret.ToString())
            setup_list()
            ' After the list is reloaded, the new ID is selected if present; otherwise the
            ' selection stays at the first entry that setup_list chose.
            For i As Integer = 0 To id_count - 1
                If id_list(i) = in_id Then
                    cbId.SelectedIndex = i
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        ' Logs the IDs as numbered lines, for example " 0. = ..."; setup_list then queries the
        ' library again to rebuild the combos.
        id_count = obj_info.get_id_list(id_list, name_list, MAX_ID)
        OutLog(" GetList() id_count = " & id_count.ToString())

        For i As Integer = 0 To id_count - 1
            OutLog(" " & DshLib.LeftPad(i.ToString(), 3) & ". = " & id_list(i) & Chr(10))
        Next

        setup_list()
    End Sub

    Private Sub btnSetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetInfo.Click
        Dim ret As Integer

        ' The 13 here is replaced by init_set, which passes the cbMF value. With no ID selected
        ' there is nothing to set.
        If cbId.SelectedIndex < 0 Then Return
        obj_info = New DshPrj(eqid, id_list(cbId.SelectedIndex), 13)
        ' A return of -1 means a carrier, material or recipe check failed; in that case obj_info
        ' is not stored.
        ret = set_prj_info()

        If ret <> 0 Then
            Exit Sub
        End If

        ret = obj_info.set()
        OutLog(" obj_info.set() ei=" & ret.ToString())
        disp_obj_info()
    End Sub

    Private Sub btnGetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetInfo.Click
        Dim ret As Integer

        If cbId.SelectedIndex < 0 Then Return
        ' Only a negative result is treated as failure; zero or positive results go on to display
        ' the object.
        ret = obj_info.get(id_list(cbId.SelectedIndex))
        OutLog(" obj_info.get() ei=" & ret.ToString())

        If ret < 0 Then
            Exit Sub
        End If
        disp_obj_info()
    End Sub

    Private Sub btnDelIno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelIno.Click
        Dim ret As Integer

        If cbId.SelectedIndex < 0 Then Return
        ' The list is reloaded after the delete, so the selection returns to the first remaining
        ' ID or to "----".
        ret = obj_info.delete(id_list(cbId.SelectedIndex))
        OutLog(" obj_info.delete() ei=" & ret.ToString())
        setup_list()

    End Sub

    Private Sub btnSetState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetState.Click
        ' The combo index is used directly as the state value, so the item order in
        ' setup_state_list fixes the numbers; for example PAUSING is 6 and (RESERVED) is 5.
        obj_info.state = Convert.ToInt32(cbState.SelectedIndex)
    End Sub

   
    Private Sub btnGetState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetState.Click
        Dim state As Integer

        ' Reads the state of obj_info, which is the last object loaded or built, and logs it next
        ' to the ID currently shown in the combo.
        state = obj_info.state
        OutLog(" prjid = " & cbId.Text & " state = " & state.ToString)

    End Sub
#End Region

#Region "PRJオブジェクトの各種設定の実処理"
    ''' <summary>
    ''' Index 0 (carrier) gives 13 and index 1 (material) gives 14; any other index gives 0, and
    ''' set_prj_info treats that like the carrier case because it only tests for 14.
    ''' </summary>
    Private Function get_MF() As Integer
        Dim num As Integer
        num = cbMF.SelectedIndex
        If num = 0 Then
            Return 13
        ElseIf num = 1 Then
            Return 14
        End If
        Return 0
    End Function
    ' PRJオブジェクトの情報欄から設定をセットする
    Private Function set_prj_info() As Integer
        Dim carcount As Integer
        Dim c_id() As String
        Dim mid_count As Integer
        Dim m_id() As String

        Dim ceid_c As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim mf As Integer
        Dim ceid As UInt32
        Dim rcp_id As String = ""
        Dim start As Integer
        Dim pr As Integer

        ' Convert.ToInt32 throws a FormatException if the priority or start text is not numeric.
        pr = Convert.ToInt32(cbPr.Text)
        start = Convert.ToInt32(cbStart.Text)
        ' 1 when a CEID is selected, so the loop below adds it exactly once, and 0 when none is.
        ceid_c = If(cbCeid.SelectedIndex = -1, 0, 1)
        ' cbCeid shows names, but its items were added in ceid_list order, so the same index gives
        ' the numeric CEID.
        ceid = If(cbCeid.SelectedIndex = -1, 0UI, ceid_list(cbCeid.SelectedIndex))
        mf = get_MF()

        ' Both counts start at 0, so the branch that is not taken appends nothing; each buffer has
        ' 51 slots (indices 0 to 50).
        carcount = 0
        mid_count = 0
        ReDim c_id(50)
        ReDim m_id(50)

        If mf <> 14 Then
            carcount = Convert.ToInt32(txtCarCount.Text)
            ' A carrier must be selected, and the count may not exceed the number of carriers
            ' listed; a count of 0 or less passes and adds no carrier.
            If (cbCarid.SelectedIndex = -1) OrElse carcount > cbCarid.Items.Count Then
                OutLog(" !! carrier not set")
                Return -1
            End If

            ' The first carcount carriers in the combo are used, not the selected one; with items
            ' A, B, C and a count of 2 this gives A and B.
            For i = 0 To carcount - 1
                c_id(i) = cbCarid.Items(i).ToString
            Next
        Else
            mid_count = Convert.ToInt32(txtMidCount.Text)

            ' cbMid holds 25 items, so a larger count is refused like a missing carrier.
            If mid_count > cbMid.Items.Count Then
                OutLog(" !! material not set")
                Return -1
            End If
            ' Takes the first entries of the fixed list, so a count of 3 gives MID-0, MID-1 and
            ' MID-2.
            For i = 0 To mid_count - 1
                m_id(i) = cbMid.Items(i).ToString
            Next

        End If

        If cbRcpid.SelectedIndex = -1 Then
            OutLog(" !! recipe not found")
            Return -1
        End If
        ' The recipe is taken from the combo text, which is the selected recipe ID.
        rcp_id = cbRcpid.Text

        ' init_set runs before the carrier, material and CE appends, so those values are added to
        ' the object that init_set has just set up.
        obj_info.init_set(cbId.Text, mf, pr, rcp_id, start)

        For j = 0 To carcount - 1
            ' The IDs are joined onto the property with no separator between them.
            obj_info.carid = obj_info.carid & c_id(j)
        Next
        For k = 0 To mid_count - 1
            obj_info.mid = obj_info.mid & m_id(k)
        Next
        ' ceid_c is 0 or 1, so this adds at most the single selected CEID.
        For l = 0 To ceid_c - 1
            obj_info.add_ceid(ceid_list(cbCeid.SelectedIndex))
        Next

        Return 0

    End Function

    ' PRJオブジェクト用コンボボックスの内容設定
    Private Sub setup_state_list()

        ' The order of these items defines the numeric state values used by btnSetState_Click.
        cbState.Items.Clear()
        cbState.Items.Add("QUEUED")
        cbState.Items.Add("SETTING_UP")
        cbState.Items.Add("WAITING_FOR_START")
        cbState.Items.Add("PROCESSING")
        cbState.Items.Add("PROCESS_COMPLETE")
        cbState.Items.Add("(RESERVED)")
        cbState.Items.Add("PAUSING")

        cbState.SelectedIndex = 0

        ' Material Combo
        cbMid.Items.Clear()
        ' Fixed material IDs MID-0 to MID-24; set_prj_info relies on this count of 25 when it
        ' checks the material count.
        For ix As Integer = 0 To 24
            cbMid.Items.Add("MID-" & ix.ToString)
        Next
        cbMid.SelectedIndex = 0

        cbStart.SelectedIndex = 0

        ' cbStart and cbPr get their items elsewhere; here only their starting selections are
        ' chosen, and cbPr starts at its second item.
        cbPr.SelectedIndex = 1

        cbCmd.Items.Clear()
        ' The selected command text is sent as-is as the S16F5 command.
        cbCmd.Items.Add("ABORT")
        cbCmd.Items.Add("STOP")
        cbCmd.Items.Add("CANCEL")
        cbCmd.Items.Add("PAUSE")
        cbCmd.Items.Add("RESUME")

        cbCmd.SelectedIndex = 0

    End Sub
#End Region

#Region "PRJオブジェクトメッセージ送信イベント処理"
    Private Sub cbMF_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMF.SelectedIndexChanged
        ' The selection decides which group of inputs can be edited; it matches get_MF, where
        ' index 0 is carrier and any other index is material.
        Select Case cbMF.SelectedIndex
            Case 0  ' Carrier
                label4.Enabled = True
                txtCarCount.Enabled = True
                label5.Enabled = True
                cbCarid.Enabled = True

                label22.Enabled = False
                txtMidCount.Enabled = False
                label21.Enabled = False
                cbMid.Enabled = False
            Case Else
                'Material
                label4.Enabled = False
                txtCarCount.Enabled = False
                label5.Enabled = False
                cbCarid.Enabled = False

                label22.Enabled = True
                txtMidCount.Enabled = True
                label21.Enabled = True
                cbMid.Enabled = True
        End Select
    End Sub

    Private Sub btnS16F5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS16F5.Click
        Dim ei As Integer
        Dim send_info As DshS16F5Send
        Dim para As Integer

        ' With no PRJ IDs listed there is nothing to address, so no send is made.
        If id_count = 0 Then Exit Sub

        ' Any selection above 0 adds one name/value parameter taken from the two text boxes.
        para = cbCount.SelectedIndex
        'PRJオブジェクトの生成
        send_info = New DshS16F5Send(eqid, cbId.Text, cbCmd.Text)
        'パラメータ設定
        If para > 0 Then

            send_info.add_para(txtParacmd.Text, txtParavalue.Text)
        End If

        'オブジェクト設定メッセージ
        erinfo5 = New DshS16Rsp()
        'S16F5送信
        ei = send_info.send_S16F5(erinfo5, cback_s16f5, 1605)
        ' ei is only the immediate result of starting the send; the reply is handled later in
        ' callback_S16F5.
        OutLog(" send_info.send_S16F5() ei = " & ei.ToString())

    End Sub
    ''' <summary>
    ''' Logs end_status and displays the reply only when end_status is 0; the reply object is
    ''' disposed in either case.
    ''' </summary>
    Private Shared Function callback_S16F5(ByVal eqid As Integer, ByVal end_status As Integer, ByRef errinfo As DshS16Rsp, ByVal upara As UInt32) As Integer
        DshLog.log(" ! send_info send_S16F5 Callback() end_status = " & end_status.ToString() & Chr(10))
        If end_status = 0 Then disp_prj_info.disp_DshS16Rsp(6, errinfo)
        errinfo.Dispose()
        Return 0
    End Function

    Private Sub btnS16F11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS16F11.Click
        Dim ei As Integer
        Dim send_info As PrilavelS16F11Send
        Dim _obj As DshPrj

        ' Every early exit clears go_flag, so the timer can try again on its next tick.
        If id_count = 0 Then
            go_flag = 0
            Exit Sub
        End If

        ' Reloads the project from the library by its ID, so the send carries what was last stored
        ' with Set Info, not any unsaved form input.
        _obj = New DshPrj(eqid)
        ei = _obj.get(cbId.Text)
        If ei < 0 Then
            OutLog("prj_class.get error")
            go_flag = 0
            Exit Sub
        End If

        'PRJオブジェクトの生成
        send_info = New PrilavelS16F11Send(eqid, _obj)
        'オブジェクト生成メッセージ
        erinfo11 = New DshS16Rsp()
        'S16F11送信
        ei = send_info.send_s16f11(erinfo11, cback_s16f11, 1611)
        OutLog(" send_info.send_S16F11() ei = " & ei.ToString())
        ' A failed start clears go_flag here, because no callback will run to clear it.
        If ei <> 0 Then go_flag = 0

    End Sub
    ''' <summary>
    ''' Displays the reply only on end_status 0, then disposes it.
    ''' </summary>
    Private Shared Function callback_S16F11(ByVal eqid As Integer, ByVal end_status As Integer, ByRef errinfo As DshS16Rsp, ByVal upara As UInt32) As Integer
        DshLog.log(" ! send_info send_S16F11 Callback() end_status = " & end_status.ToString() & Chr(10))
        If end_status = 0 Then disp_prj_info.disp_DshS16Rsp(12, errinfo)
        errinfo.Dispose()

        ' This runs whatever end_status is and reopens the timer gate for the next S16F11.
        go_flag = 0
        Return 0
    End Function

    Private Sub btnS16F15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS16F15.Click
        Dim ei As Integer
        Dim send_info As PrilavelS16F15Send

        ' Asks about the single project shown in cbId.
        If id_count = 0 Then Exit Sub
        'PRJオブジェクトの生成
        send_info = New PrilavelS16F15Send(eqid)
        send_info.add_id(cbId.Text)

        'オブジェクト生成メッセージ
        erinfo15 = New DshS16MultiPrjRsp()
        'S16F15送信
        ei = send_info.send_S16F15(erinfo15, cback_s16f15, 1615)
        OutLog(" send_info.send_S16F15() ei = " & ei.ToString())

    End Sub
    Private Shared Function callback_S16F15(ByVal eqid As Integer, ByVal end_status As Integer, ByRef errinfo As DshS16MultiPrjRsp, ByVal upara As UInt32) As Integer
        DshLog.log(" ! send_info send_S16F15 Callback() end_status = " & end_status.ToString() & Chr(10))
        If end_status = 0 Then disp_prj_info.disp_DshS16MultiPrjRsp(16, errinfo)
        errinfo.Dispose()
        Return 0
    End Function
    Private Sub btnS16F17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS16F17.Click
        Dim ei As Integer
        Dim send_info As PrilavelS16F17Send

        If id_count = 0 Then Exit Sub
        'PRJオブジェクトの生成
        send_info = New PrilavelS16F17Send(eqid)
        ' Adds the selected ID by appending it to the prjid string of the list inside the send
        ' object.
        send_info.list.prjid = send_info.list.prjid & cbId.Text

        'オブジェクト生成メッセージ
        erinfo17 = New DshS16MultiPrjRsp()
        'S16F17送信
        ei = send_info.send_S16F17(erinfo17, cback_s16f17, 1617)
        OutLog(" send_info.send_S16F17() ei = " & ei.ToString())

    End Sub

    ''' <summary>
    ''' Same pattern as the S16F15 callback: the reply is displayed only on success and is always
    ''' disposed.
    ''' </summary>
    Private Shared Function callback_S16F17(ByVal eqid As Integer, ByVal end_status As Integer, ByRef errinfo As DshS16MultiPrjRsp, ByVal upara As UInt32) As Integer
        DshLog.log(" ! send_info send_S16F17 Callback() end_status = " & end_status.ToString() & Chr(10))
        If end_status = 0 Then disp_prj_info.disp_DshS16MultiPrjRsp(18, errinfo)
        errinfo.Dispose()

        Return 0
    End Function

    ''' <summary>
    ''' No ID is involved, so this send has no id_count guard.
    ''' </summary>
    Private Sub btnS16F19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS16F19.Click
        Dim ei As Integer
        Dim send_info As PrilavelS16F19Send
        'PRJオブジェクトの生成
        send_info = New PrilavelS16F19Send(eqid)

        'オブジェクト生成メッセージ
        list19 = New DshPrjStateList()

        'S16F19送信
        ei = send_info.send_S16F19(list19, cback_s16f19, 1619)
        OutLog(" send_info.send_S16F19() ei = " & ei.ToString())
    End Sub

    ''' <summary>
    ''' The state list is displayed only when end_status is 0 and is disposed in every case.
    ''' </summary>
    Private Shared Function callback_S16F19(ByVal eqid As Integer, ByVal end_status As Integer, ByRef list As DshPrjStateList, ByVal upara As UInt32) As Integer
        DshLog.log(" ! send_info send_S16F19 Callback() end_status = " & end_status.ToString() & Chr(10))
        If end_status = 0 Then disp_prj_info.disp_DshPrjStateList(list)
        list.Dispose()
        Return 0
    End Function
    ''' <summary>
    ''' Only the equipment number and prj_space are passed; the result comes back through
    ''' callback_S16F21.
    ''' </summary>
    Private Sub btnS16F21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS16F21.Click
        Dim ei As Integer
        Dim send_info As PrilavelS16F21Send
        'PRJオブジェクトの生成
        send_info = New PrilavelS16F21Send(eqid)

        'S16F21送信
        ei = send_info.send_S16F21(prj_space, cback_s16f21, 1621)
        OutLog(" send_info.send_S16F21() ei = " & ei.ToString())
    End Sub

    ''' <summary>
    ''' The count arrives ByRef and is only logged when end_status is 0; no reply object is disposed
    ''' here.
    ''' </summary>
    Private Shared Function callback_S16F21(ByVal eqid As Integer, ByVal end_status As Integer, ByRef count As Integer, ByVal upara As UInt32) As Integer
        DshLog.log(" ! send_info send_S16F21 Callback() end_status = " & end_status.ToString() & Chr(10))
        If end_status = 0 Then DshLog.log(" prj space = " & count.ToString())
        Return 0
    End Function
#End Region

#Region "19Start - 21Stp イベント処理"
    Private Sub btnEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnable.Click
        ' Restarts the counter shown in txtCount and starts one-second ticks; the two buttons are
        ' toggled so only the opposite action is available.
        t_count = 0
        timer1.Interval = 1000
        timer1.Enabled = True
        btnEnable.Enabled = False
        btnDisable.Enabled = True
    End Sub

    Private Sub btnDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisable.Click
        ' Stops new sends only; an S16F11 already in progress still clears go_flag when its
        ' callback runs.
        timer1.Enabled = False
        btnEnable.Enabled = True
        btnDisable.Enabled = False
    End Sub

    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick
        ' The timer is stopped while the tick runs the send and is restarted afterwards.
        timer1.Enabled = False

        ' go_flag is 0 only when no timer-driven S16F11 is in progress, so at most one is
        ' outstanding; a tick that finds it at 1 does nothing.
        If (go_flag = 0) Then
            go_flag = 1
            t_count = t_count + 1
            txtCount.Text = t_count.ToString
            btnS16F11_Click(sender, e)
        End If
        timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Shared, so the gate and counter are common to every open PRJ form, whatever its equipment
    ''' number.
    ''' </summary>
    Private Shared go_flag As Integer = 0
    Private Shared t_count As Integer = 0

#End Region
End Class
