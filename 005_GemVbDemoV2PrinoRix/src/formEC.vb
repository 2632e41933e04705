' Provides a window, one per equipment number eqid, for browsing equipment constants through a
' DshEC object and for sending S2F13, S2F15 and S2F29 requests built from a list of IDs the user
' picks. On load it fills the combo box from the parallel arrays id_list and name_list. Most value
' handlers first call get_id, which points ec_class at the selected ID and checks it is valid
' before anything is read or written. Sends finish asynchronously: Shared callbacks log the reply
' and then signal the owning window through its handle in h_ec with a WM_btn message, which
' WndProc turns into a button enable. A one-second timer can repeat S2F13, gated by the Shared
' go_flag so a new request waits until the previous reply has arrived.
Imports System.Runtime.InteropServices
Imports ObdeLia
Partial Public Class formEC
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    Protected Overrides Sub Finalize()
        MyBase.Finalize()
    End Sub

    ''' <summary>
    ''' Index into the Shared h_ec array and the main form's fEC array. h_ec is declared with bound
    ''' 7, so eqid must be 0 to 7.
    ''' </summary>
    Public eqid As Integer
    Private fm As formMain
    ''' <summary>
    ''' Window handles indexed by eqid. A slot is non-zero only while its window is open, so the
    ''' Shared callbacks can tell whether there is still a window to notify.
    ''' </summary>
    Public Shared h_ec(7) As IntPtr

    Private Sub formEC_Load(ByVal sender As Object, _
                            ByVal e As System.EventArgs) _
                            Handles MyBase.Load
        ' Stored per eqid in a Shared field, so the callbacks signal the window of their eqid.
        h_ec(eqid) = Me.Handle
        fm = formid.fm
        Me.Top = 0
        ' Places this window at the top of the screen, directly to the right of the main form.
        Me.Left = fm.Left + fm.Width
        ' When the main form's ck_equip check returns True, the whole S2Fx group box is disabled.
        If fm.ck_equip() Then
            gbS2Fx.Enabled = False
        End If
        ' ec_class must exist before SelectedIndex is set below. Setting the index raises
        ' SelectedIndexChanged, which runs refresh_val and get_id, and both use ec_class.
        ec_class = New DshEC(eqid)
        ' Returns how many IDs were written into the parallel arrays, at most MAX_ID. Entry i of
        ' id_list belongs to entry i of name_list and to combo item i.
        id_count = ec_class.get_id_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        If id_count > 0 Then
            For i As Integer = 0 To id_count - 1
                cbId.Items.Add(name_list(i))
            Next
            ' Selecting the first item shows its value in txtVal right away, through
            ' cbId_SelectedIndexChanged. With zero IDs nothing is selected and SelectedIndex stays
            ' -1.
            cbId.SelectedIndex = 0
        End If
    End Sub

    Private Sub formEC_FormClosing(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.FormClosingEventArgs) _
            Handles MyBase.FormClosing
        ' Clears the main form's reference and this window's handle slot, so a callback that
        ' arrives after closing skips SendMessage. It also re-enables the main form's btnEc so
        ' another EC window can be opened.
        formid.fEC(eqid) = Nothing
        h_ec(eqid) = IntPtr.Zero
        fm.btnEc.Enabled = True
        ' Passes the close on to an open formDgv through its close_flag.
        post_closing()
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    '===== ComboBox上のIDを得る。=====
    Private Function get_id() As Integer
        ' Needs a selected item: the combo index is used directly as the index into id_list and
        ' name_list. set_id then moves ec_class to that ID, and its valid flag decides the result.
        Dim id As UInteger = id_list(cbId.SelectedIndex)
        ec_class.set_id(id)
        If Not ec_class.valid Then      'check invalid
            Me.OutLog("!! ecid invalid")
            ' Returns UNDEFID (-1) on failure. Some callers test this value, others test
            ' ec_class.valid again instead.
            Return -1
        Else
            Me.OutLog("** ecid = " & id.ToString & " " & name_list(cbId.SelectedIndex))
            Return id
        End If
    End Function

    '**************************************************
    '  等級１：等級０の機能とＩＤリスト表示機能
    '**************************************************
    'リスト表示
    Private Sub btnGetList_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles btnGetList.Click
        Me.OutLog("----- ECID List -----")
        ' The result is not used. The call only moves ec_class to the current selection and logs
        ' it.
        Dim id As Integer = get_id()
        ' Re-reads the ID list into the arrays and logs one numbered line per entry. The combo box
        ' items are not rebuilt here.
        Dim count As Integer = ec_class.get_id_list(id_list, name_list, MAX_ID)
        For i As Integer = 0 To count - 1
            Me.OutLog(" " & DshLib.LeftPad(i.ToString, 3) & ". = " _
            & DshLib.LeftPad(id_list(i).ToString, 5) & " " _
            & name_list(i) & vbLf)
        Next
    End Sub


    '===== 値を取得して表示 =====
    Private Sub btnGetAll_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) _
           Handles btnGetAll.Click
        Dim id As Integer = get_id()
        ' Writes every property of the EC currently selected in ec_class to the log.
        disp_v_info.disp_DshEC(ec_class)
    End Sub

    Private Sub btnGetName_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles btnGetName.Click
        Dim id As Integer = get_id()
        If Not ec_class.valid Then
            Exit Sub
        End If
        Me.OutLog(" vname = " & ec_class.name)
    End Sub


    '===== 値を設定する。 =====
    Private Sub btnSetVal_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnSetVal.Click
        Dim id As Integer = get_id()
        If Not ec_class.valid Then
            Exit Sub
        End If

        Dim s As String = txtVal.Text
        ' Turns the text into a native buffer in the EC's own format. The buffer is released with
        ' FreeCoTaskMem once set_value has returned, and a negative result is reported as a set
        ' error.
        Dim p As IntPtr = ObdeLia.DshLib.StringToFormatData(s, ec_class.format)
        If ec_class.set_value(p) < 0 Then
            Me.OutLog(" !! set error")
        Else
            Me.OutLog(" set OK")
        End If
        Marshal.FreeCoTaskMem(p)
        Exit Sub
    End Sub


    '===== 値を取得して表示 =====
    Private Sub btnGetVal_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles btnGetVal.Click
        Dim id As Integer = get_id()
        If Not ec_class.valid Then
            Exit Sub
        End If

        ' Formats the raw value buffer by the EC's format code, using size as the element count.
        Dim str_value As String = _
            ObdeLia.DshLib.DshPtrToFmtDataString(ec_class.value, _
                ec_class.format, ec_class.size)
        Me.OutLog(" value = " & str_value)
        'LISTの場合
        If ec_class.list_vcount > 0 Then
            Me.OutLog("      - LIST items - v count = " _
                & ec_class.list_vcount.ToString)
            disp_v_info.disp_linked_var(eqid, _
                ec_class.list_vcount, ec_class.list_vid_list, 0)
        End If

        'フォーマット別に対応した値取得関数で値を取得する。
        Me.get_value_by_format()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Maps the format code to a typed variable, fetches the value into it and logs type name and
    ''' value. For example, format 44 reads a UInt32, and a result above zero logs "    U4
    ''' value = 12", because PadRight(10) fills "U4" out to ten characters.
    ''' </summary>
    Private Sub get_value_by_format()
        Dim str As String = ""
        Dim type_name As String
        Dim type_value As String
        Dim u1 As Byte = 0
        Dim s1 As SByte = 0
        Dim u2 As UInt16 = 0
        Dim s2 As Int16 = 0
        Dim u4 As UInt32 = 0
        Dim s4 As Int32 = 0
        Dim u8 As UInt64 = 0
        Dim s8 As Int64 = 0
        Dim f4 As Single = 0
        Dim f8 As Double = 0
        Dim bv As Boolean = False
        type_name = ""
        type_value = ""
        Dim rc As Integer = 0
        '
        Me.OutLog("==== get_value() method ====")
        ' A format code not listed here leaves rc at 0, so it is logged as "value not set" and not
        ' as an error.
        Select Case ec_class.format
            Case 0
                type_name = "L"
                rc = ec_class.get_value(s4)
                type_value = s4.ToString
            Case 16
                type_name = "A"
                ' The string value is read straight into type_value, so no ToString conversion is
                ' needed for this case.
                rc = ec_class.get_value(type_value)
            Case 8
                type_name = "B"
                rc = ec_class.get_value(u1)
                type_value = u1.ToString
            Case 41
                type_name = "U1"
                rc = ec_class.get_value(u1)
                type_value = u1.ToString
            Case 25
                type_name = "I1"
                rc = ec_class.get_value(s1)
                type_value = s1.ToString
            Case 42
                type_name = "U2"
                rc = ec_class.get_value(u2)
                type_value = u2.ToString
            Case 26
                type_name = "I2"
                rc = ec_class.get_value(s2)
                type_value = s2.ToString
            Case 44
                type_name = "U4"
                rc = ec_class.get_value(u4)
                type_value = u4.ToString
            Case 28
                type_name = "I4"
                rc = ec_class.get_value(s4)
                type_value = s4.ToString
            Case 40
                type_name = "U8"
                rc = ec_class.get_value(u8)
                type_value = u8.ToString
            Case 24
                type_name = "I8"
                rc = ec_class.get_value(s8)
                type_value = s8.ToString
            Case 36
                type_name = "F4"
                rc = ec_class.get_value(f4)
                type_value = f4.ToString
            Case 32
                type_name = "F8"
                rc = ec_class.get_value(f8)
                type_value = f8.ToString
            Case 9
                type_name = "BOOLEAN"
                rc = ec_class.get_value(bv)
                type_value = bv.ToString
        End Select
        ' rc < 0 means bad ID or format, rc = 0 means the EC has no value yet, and any positive rc
        ' means the value was read.
        If rc < 0 Then
            Me.OutLog(" !! ID or format error ")
        ElseIf rc = 0 Then
            Me.OutLog(" >> value not set")
        Else
            str = "    " & type_name.PadRight(10) _
                & "value = " & type_value
            Me.OutLog(str)
        End If
        Exit Sub
    End Sub

    '===== Nominal値の取得 =====
    Private Sub btnGetNominal_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnGetNominal.Click
        Dim id As Integer = get_id()
        ' Sets the ID on ec_class again when get_id succeeded, so the nominal value is read for
        ' the selected ID.
        If id <> UNDEFID Then ec_class.set_id(id)
        If Not ec_class.valid Then
            Exit Sub
        End If

        Dim str_value As String = _
            ObdeLia.DshLib.DshPtrToFmtDataString(ec_class.nominal, _
                ec_class.format, ec_class.size)
        Me.OutLog(" nominal = " & str_value)
    End Sub

    '===== min値の取得 =====
    Private Sub btnGetMin_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnGetMin.Click
        Dim id As Integer = get_id()
        If Not ec_class.valid Then
            Exit Sub
        End If
        Dim str_value As String = _
          ObdeLia.DshLib.DshPtrToFmtDataString(ec_class.min_value, _
            ec_class.format, ec_class.min_size)
        Me.OutLog(" min = " & str_value)
    End Sub

    '===== Max値の取得 =====
    Private Sub btnGetMax_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnGetMax.Click
        Dim id As Integer = get_id()
        If Not ec_class.valid Then
            Exit Sub
        End If
        Dim str_value As String = _
            ObdeLia.DshLib.DshPtrToFmtDataString(ec_class.max_value, _
                ec_class.format, ec_class.max_size)
        Me.OutLog(" max = " & str_value)
    End Sub

    '===== データフォーマットの取得 =====
    Private Sub btnGetFormat_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnGetFormat.Click
        Dim id As Integer = get_id()
        If id <> UNDEFID Then ec_class.set_id(id)

        If Not ec_class.valid Then
            Exit Sub
        End If
        Me.OutLog(" vname = " & ec_class.name)
        ' get_ic_name turns the numeric format code into its display name.
        Me.OutLog(" fmt = " & ObdeLia.HSMS.get_ic_name(ec_class.format))
    End Sub

    '===== values のデータサイズを得る。 =====
    Private Sub btnGetArraySize_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnGetArraySize.Click
        Dim id As Integer = get_id()
        If Not ec_class.valid Then
            Exit Sub
        End If
        ' size is the number of elements in the value, the same count the display routines pass
        ' along with format.
        Me.OutLog(" size = " & ec_class.size.ToString)
    End Sub

    '===== 入力された値の妥当性チェック =====
    Private Sub btnCheckVal_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnCheckVal.Click
        Dim id As Integer = get_id()
        If Not ec_class.valid Then
            Exit Sub
        End If

        Dim str As String = txtVal.Text
        Dim p As IntPtr = ObdeLia.DshLib.StringToFormatData(str, _
            ec_class.format)
        ' Checks the typed input against the EC's range without storing it. 0 means inside min and
        ' max, -2 below min, -3 above max, and any other code is reported as an ID error.
        Dim rc As Integer = ec_class.check_value(p)
        If rc = 0 Then
            Me.OutLog(" min >= val <= max")
        ElseIf rc = -2 Then
            Me.OutLog(" min < val")
        ElseIf rc = -3 Then
            Me.OutLog(" val > max")
        Else
            Me.OutLog(" !! id error")
        End If

        Marshal.FreeCoTaskMem(p)
        Exit Sub
    End Sub

    '===== V-IDの単位名の取得 =====
    Private Sub btnGetUnits_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnGetUnits.Click
        Dim id As Integer = get_id()
        If Not ec_class.valid Then
            Exit Sub
        End If
        Me.OutLog(" units = " & ec_class.units)
    End Sub

    '**************************************************
    '  等級２：S2F13関連機能追加
    '**************************************************
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Const UNDEFID As Integer = -1
    ''' <summary>
    ''' The single DshEC reused for every lookup; set_id repoints it each time rather than creating
    ''' a new object.
    ''' </summary>
    Private ec_class As ObdeLia.DshEC
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Const MAX_ID As Integer = 8192
    Private id_count As Integer
    Private id_list(MAX_ID - 1) As UInteger
    Private name_list(MAX_ID - 1) As String
    '''''''''''''''''''''''''''''''''''''''''''''''''''

    '===== EC要求選択のリセット =====
    Private Sub btnReset_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnReset.Click
        ' Empties both the visible list and the counter, so the next Add starts again at
        ' vid_list(0).
        lstId.Items.Clear()
        vid_count = 0
    End Sub

    '===== EC要求選択への追加 =====
    Private vid_count As Integer = 0
    ''' <summary>
    ''' Held by each formEC instance, so Add and Reset in one window change only that window's
    ''' list. It holds at most MAX_ID IDs.
    ''' </summary>
    Private vid_list(MAX_ID - 1) As UInteger
    Private Sub btnAdd_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnAdd.Click
        ' With nothing selected there is no ID to add.
        If cbId.SelectedIndex < 0 Then
            Exit Sub
        End If
        Dim id As UInteger = id_list(cbId.SelectedIndex)
        ' Appends without checking for duplicates, so the same ID can be requested twice. The list
        ' box text and vid_list entries stay in step because each click appends to both.
        lstId.Items.Add(cbId.Text)
        vid_list(vid_count) = id
        vid_count += 1
    End Sub

    '===== EC S2F13 送信 =====
    Public Shared WM_btn As Integer = &HBB8     ' 3000
    Public Shared BTN_S2F13 As Integer = 0
    Public Shared BTN_S2F15 As Integer = 1
    Public Shared BTN_S2F29 As Integer = 2
    ''' <summary>
    ''' One Shared delegate serves every formEC instance; the callback finds its window through the
    ''' eqid argument.
    ''' </summary>
    Private Shared cback_s2f13 As New _
        ObdeLia.PrilavelCallback.callback_s2f13(AddressOf callback_S2F13)
    ''' <summary>
    ''' Shared reply buffer; each S2F13 send replaces it with a new list that the callback fills and
    ''' disposes.
    ''' </summary>
    Private Shared rsp_info213 As ObdeLia.PrilavelV_ValueList
    Private Sub btnS2F13_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnS2F13.Click
        ' The button stays disabled until the callback posts WM_btn, or until the send fails just
        ' below.
        btnS2F13.Enabled = False
        Dim send_info As New ObdeLia.PrilavelS2F13Send
        send_info.eqid = eqid
        ' eqid is assigned before clear() and stays set; clear() then leaves an empty ID list to
        ' be filled from vid_list.
        send_info.clear()

        ' With vid_count 0 the request goes out with no IDs.
        For i As Integer = 0 To vid_count - 1
            send_info.add_vid(vid_list(i))
        Next

        rsp_info213 = New ObdeLia.PrilavelV_ValueList()
        ' 213 is the user parameter handed back to callback_S2F13 as upara, where it is logged.
        Dim ei As Integer = _
            send_info.send_s2f13(rsp_info213, cback_s2f13, 213)
        If ei < 0 Then
            ' A failed send will produce no callback, so go_flag and the button are reset here;
            ' otherwise the timer would stop sending.
            go_flag = 0
            btnS2F13.Enabled = True
        End If
        Me.OutLog(" send_info.send_S2F13() ei = " _
        & ei.ToString)

        Exit Sub
    End Sub

    '===== callback 関数 =====
    Private Shared Function callback_S2F13(ByVal eqid As Integer, _
            ByVal end_status As Integer, ByRef rsp_info As ObdeLia.PrilavelV_ValueList, _
        ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S2F13 Callback() end_status = " _
            & end_status.ToString & vbLf)
        DshLog.log(" upara = " & upara.ToString & vbLf)
        ' Only a successful reply (end_status 0) is displayed, but the list is disposed in every
        ' case.
        If end_status = 0 Then
            disp_v_info.disp_DshV_ValueList("----- EC value list -----", rsp_info)
        End If
        rsp_info.Dispose()
        ' Clears the Shared gate so the next timer tick can send again.
        go_flag = 0
        If h_ec(eqid) <> IntPtr.Zero Then
            ' SendMessage with LParam 1 makes WndProc re-enable btnS2F13 on the window that made
            ' the request.
            ObdeLia.dsh_lib.SendMessage(h_ec(eqid), WM_btn, BTN_S2F13, 1)
        End If
        Return 0
    End Function

    '===== EC S2F15 送信 =====
    Private Shared cback_s2f15 As New _
        ObdeLia.PrilavelCallback.callback_s2f15(AddressOf callback_S2F15)
    ''' <summary>
    ''' Shared slot passed to send_s2f15 for the reply code. The callback logs the eac it receives
    ''' when end_status is 0.
    ''' </summary>
    Private Shared eac As Integer = 0

    Private Sub btnS2F15_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnS2F15.Click
        Dim send_info As New ObdeLia.PrilavelS2F15Send(eqid)
        ' An empty selection list is refused here, before any DshEC objects are built.
        If vid_count = 0 Then
            Me.OutLog(" !! no ID setting")
            Exit Sub
        End If

        Dim ec As ObdeLia.DshEC
        For i As Integer = 0 To vid_count - 1
            ' A new DshEC for each selected ID supplies its current format, size and value, which
            ' are packed into the S2F15 request.
            ec = New ObdeLia.DshEC(eqid, vid_list(i))
            send_info.add_v_info(ec.id, _
                ec.format, ec.size, ec.value)
        Next

        ' 215 is returned to callback_S2F15 as upara.
        Dim ei As Integer = send_info.send_s2f15(eac, cback_s2f15, 215)
        Me.OutLog(" send_info.send_S2F15() ei = " _
            & ei.ToString)
        Exit Sub
    End Sub

    Private Shared Function callback_S2F15(ByVal eqid As Integer, _
        ByVal end_status As Integer, ByRef eac As Integer, _
        ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S2F15 Callback() end_status = " _
            & end_status.ToString & vbLf)
        DshLog.log(" upara = " & upara.ToString & vbLf)
        If end_status = 0 Then
            DshLog.log(" eac = " & eac.ToString)
        End If
        ' go_flag is left to the S2F13 reply, which releases the timer for its next S2F13.
        Return 0
    End Function


    '===== S2F29 送信 =====
    Private Shared cback_s2f29 As New _
        ObdeLia.PrilavelCallback.callback_s2f29(AddressOf callback_S2F29)
    ''' <summary>
    ''' Instance field that receives the S2F29 name list for this window's latest request.
    ''' </summary>
    Private v_list As ObdeLia.DshEC_NameList


    Private Sub btnS2F29_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnS2F29.Click
        Dim send_info As New ObdeLia.PrilavelS2F29Send(eqid)
        ' Unlike S2F15, no empty check is made, so zero IDs are sent as an empty request.
        For i As Integer = 0 To vid_count - 1
            send_info.add_vid(vid_list(i))
        Next

        v_list = New ObdeLia.DshEC_NameList()
        ' 229 is returned to callback_S2F29 as upara; the callback displays the list on success
        ' and disposes it in every case.
        Dim ei As Integer = send_info.send_s2f29(v_list, _
            cback_s2f29, 229)
        Me.OutLog(" send_info.send_S2F29() ei = " _
            & ei.ToString)
        Exit Sub
    End Sub

    Private Shared Function callback_S2F29(ByVal eqid As Integer, _
        ByVal end_status As Integer, ByRef v_list As ObdeLia.DshEC_NameList, _
        ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S2F29 Callback() end_status = " _
            & end_status.ToString & vbLf)
        DshLog.log(" upara = " & upara.ToString & vbLf)
        If end_status = 0 Then
            disp_v_info.disp_DshEC_NameList(v_list)
        End If
        v_list.Dispose()
        Return 0
    End Function

    '===== 連続送信停止 =====
    Private Sub btnDisable_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnDisable.Click
        ' Stops repeated sending; a reply still pending will still arrive and clear go_flag.
        timer1.Enabled = False
        btnEnable.Enabled = True
        btnDisable.Enabled = False
    End Sub

    '===== 連続送信開始 =====
    Private Shared go_flag As Integer = 0
    ''' <summary>
    ''' Number of timer-driven S2F13 sends, shown in txtCount.
    ''' </summary>
    Private Shared t_count As Integer = 0
    Private Sub btnEnable_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles btnEnable.Click
        t_count = 0
        ' One tick per 1000 ms; a tick sends only when go_flag is 0.
        timer1.Interval = 1000
        timer1.Enabled = True
        btnEnable.Enabled = False
        btnDisable.Enabled = True
    End Sub

    Private Sub timer1_Tick(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles timer1.Tick
        ' The timer is stopped while the tick runs and restarted at the end, so the click handler
        ' cannot overlap with another tick.
        timer1.Enabled = False
        If go_flag = 0 Then
            go_flag = 1
            t_count += 1
            Me.txtCount.Text = t_count.ToString
            ' Sends with the current vid_list exactly as a button click would.
            Me.btnS2F13_Click(sender, e)
        End If
        timer1.Enabled = True
    End Sub

    '===== 送信終了による S2F13ボタンのenable設定 =====
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_btn Then
            Dim flag As Boolean = True
            ' LParam 0 gives False and any other value True. For example, WParam 0 with LParam 1
            ' enables btnS2F13.
            If CInt(m.LParam) = 0 Then flag = False
            Dim bt As Integer = CInt(m.WParam)
            If bt = BTN_S2F13 Then
                btnS2F13.Enabled = flag
            ElseIf bt = BTN_S2F15 Then
                btnS2F15.Enabled = flag
            ElseIf bt = BTN_S2F29 Then
                btnS2F29.Enabled = flag
            End If
        ElseIf m.Msg = 3019 Then
            Me.btnShowDgv.Enabled = True
            f_dgv = Nothing
        End If
        ' Every message, including the two handled above, still goes through to the base WndProc.
        MyBase.WndProc(m)
    End Sub

    '================================================
    '     等級３：変更情報の受信
    '================================================
    ' コンボボックスが変更されたときには、
    ' 選択されたID要素の値を表示する。
    Private Sub cbId_SelectedIndexChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) _
            Handles cbId.SelectedIndexChanged
        refresh_val()
    End Sub

    Private Sub refresh_val()
        Dim id As Integer = get_id()
        ' On an invalid ID txtVal keeps its previous text.
        If id = UNDEFID Then
            Exit Sub
        End If
        ' Shows the value in the EC's format, so it can be edited and sent with Set.
        Me.txtVal.Text = ObdeLia.DshLib.ptr_to_string(ec_class.value, ec_class.format)
    End Sub

    '================================================
    '     等級４：一覧情報表示機能
    '================================================
    Private f_dgv As formDgv = Nothing
    Private Sub btnShowDgv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowDgv.Click
        ' f_caller lets the grid window reach back to this form; btnShowDgv stays disabled until
        ' message 3019 arrives in WndProc.
        f_dgv = New formDgv
        f_dgv.f_caller = Me
        f_dgv.set_XDGV(0)
        Me.btnShowDgv.Enabled = False
        f_dgv.Show()
    End Sub

    Private Sub post_closing()
        ' Only a grid window that is still open is flagged for closing.
        If f_dgv IsNot Nothing Then
            f_dgv.close_flag = 1
        End If
    End Sub

    Private disp_DshTMsg As disp_DshTMsg = Nothing

End Class
