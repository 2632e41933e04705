' Lets the user view, set and delete value limits for each VID of one piece of equipment, and send
' the S2F45 and S2F47 messages for a chosen set of VIDs. On load it reads the VID numbers and
' names from DshV into parallel arrays, builds three rows of limit text boxes and fills cbId.
' Picking a VID loads its stored limits into those rows, and the Set, Get and Delete buttons act
' on that VID through obj_info. Add and Reset build this form's own vid_list, which both sends
' read. Closing clears this form's slot in formid.fLIMIT and re-enables btnLimit.
Imports ObdeLia

Public Partial Class formLIMIT
    Inherits Form

    ''' <summary>
    ''' Equipment number; it creates obj_info and vid_info at load and is passed to each send.
    ''' </summary>
    Public eqid As Integer

    Private fm As formMain
    Private id As UInteger = 0
    Private id_count As Integer

    ''' <summary>
    ''' Capacity for id_list and name_list; get_id_list receives it as the limit, and id_count holds
    ''' how many entries are valid.
    ''' </summary>
    Private Const MAX_ID As Integer = 256
    Private id_list(MAX_ID - 1) As UInteger
    Private name_list(MAX_ID - 1) As String
    Private obj_info As DshLimit

    Public Const UNDEFID As Integer = -1

    ''' <summary>
    ''' vid_list and index belong to each form, so every open formLIMIT (one per eqid) builds and
    ''' resets its own list, matching its lstId.
    ''' </summary>
    Private vid_list(256 - 1) As UInteger
    Private vid_info As DshV
    ''' <summary>
    ''' Number of valid entries in vid_list; the sends read only entries 0 to index - 1.
    ''' </summary>
    Private index As Integer

    ' S2F46/46用
    Private rsp_list As PrilavelLimitRspList

    ' S2F47/48 送信用
    'userdata = 2 : 指令S2F47
    Private list As PrilavelLimitList
    ''' <summary>
    ''' The callbacks are Shared and get eqid as an argument, so they touch no form instance and
    ''' display through disp_limit_info.
    ''' </summary>
    Private Shared cback_s2f45 As PrilavelCallback.callback_s2f45 = AddressOf callback_S2F45
    'userdata = 3 : 指令S2F48
    Private rsp_s2f48_list As DshS2F48LimitRspList
    Private Shared cback_s2f47 As PrilavelCallback.callback_s2f47 = AddressOf callback_S2F47

    ''' <summary>
    ''' Three limit rows at most; the layout constants place each row 24 pixels below the one before
    ''' it.
    ''' </summary>
    Private Const MAX_LMTID As Integer = 3
    Private Const W_TEXT_LMT As Integer = 40
    Private Const H_TEXT_LMT As Integer = 19
    Private Const W_TEXT2_LMT As Integer = 64
    Private Const LX_ID As Integer = 25
    Private Const LX_LOW As Integer = 89
    Private Const LX_UPP As Integer = 177
    Private Const LY_ID As Integer = 54
    Private Const DY_TEXT_LMT As Integer = 24
    Private txtIdList(MAX_LMTID - 1) As TextBox
    Private txtLowList(MAX_LMTID - 1) As TextBox
    Private txtUppList(MAX_LMTID - 1) As TextBox

    Public Sub New()
        '
        ' デザイナでフォーム作成をサポートするために必要です。
        '
        InitializeComponent()
    End Sub

    Private Sub formLIMIT_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        fm = formid.fm

        Me.Top = 0
        Me.Left = fm.Left + fm.Width

        If fm.ck_equip Then
            gbS2Fx.Enabled = False
        End If

        obj_info = New DshLimit(eqid)
        vid_info = New DshV(eqid)
        id_count = vid_info.get_id_list(id_list, name_list, MAX_ID)

        ' The text boxes must exist before cbId.SelectedIndex is set below, because that raises
        ' SelectedIndexChanged and refresh_val writes into them.
        init_limit_control()

        cbId.Items.Clear()
        If (id_count > 0) Then
            For i As Integer = 0 To id_count - 1
                cbId.Items.Add(name_list(i))
            Next
            cbId.SelectedIndex = 0
        End If
        OutLog("")
    End Sub

    Private Sub formLIMIT_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        formid.fLIMIT(eqid) = Nothing
        fm.btnLimit.Enabled = True
    End Sub

    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    ''' <summary>
    ''' Maps the combo position to its VID through the parallel arrays, then sets obj_info to that
    ''' VID so later get, set and delete calls act on it.
    ''' </summary>
    Private Function get_id() As UInteger
        id = id_list(cbId.SelectedIndex)
        obj_info.set_id(id)
        OutLog("** vid = " & id.ToString & " " & name_list(cbId.SelectedIndex))
        Return id
    End Function

    Private Sub disp_info()
        disp_limit_info.disp_DshLimit(obj_info)
        OutLog("")
    End Sub

    ''' <summary>
    ''' Parses cbCount as a decimal count and returns -1 outside 1 to 3. For example, "2" reads rows
    ''' 0 and 1 and ignores row 2. Each upper and lower text is converted to a native buffer in
    ''' obj_info's format, and both buffers are freed after add_limitid in the same pass.
    ''' </summary>
    Private Function set_limit_info() As Integer
        Dim ei As Integer = 0
        Dim count As Integer = CInt(Convert.ToInt32(cbCount.Text, 10))
        If (count <= 0 Or count > MAX_LMTID) Then
            Return -1
        End If

        ' Clears the earlier entries first, so obj_info holds only the rows entered now.
        obj_info.clear()

        Dim fmt As Integer = obj_info.format
        For i As Integer = 0 To count - 1
            Dim idv As Integer = Convert.ToInt32(txtIdList(i).Text, 10)
            Dim upperPtr As IntPtr = DshLib.StringToFormatData(txtUppList(i).Text, fmt)
            Dim lowerPtr As IntPtr = DshLib.StringToFormatData(txtLowList(i).Text, fmt)

            obj_info.add_limitid(idv, upperPtr, lowerPtr)
            Runtime.InteropServices.Marshal.FreeCoTaskMem(upperPtr)
            Runtime.InteropServices.Marshal.FreeCoTaskMem(lowerPtr)

        Next
        Return ei
    End Function

    Private Sub btnSetVLimit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetVLimit.Click
        ' Runs before set_limit_info so that obj_info is pointed at the selected VID before it is
        ' cleared and refilled.
        Dim tmp_id As UInteger = get_id()

        If (set_limit_info() < 0) Then ' <- 複数ID同時設定対応
            OutLog(" !! set error")
            Exit Sub
        End If

        ' The result is displayed only when set returns 0.
        Dim ei As Integer = obj_info.set()
        OutLog(" obj_info.set() ei = " & ei.ToString)
        If (ei = 0) Then
            disp_info()
        End If
    End Sub

    Private Sub btnGetVLimt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetVLimt.Click
        Dim tmp_id As UInteger = get_id()
        If (tmp_id = ULong.MaxValue) Then
            Exit Sub
        End If
        ' Uses the field id, which get_id has just set.
        Dim ei As Integer = obj_info.get(id)
        OutLog(" ojb_info.get() ei = " & ei.ToString)
        If (ei = 0) Then
            disp_info()
        End If
    End Sub

    Private Sub btnDeVLimit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeVLimit.Click
        Dim tmp_id As UInteger = get_id()
        If (tmp_id = ULong.MaxValue) Then
            Exit Sub
        End If
        Dim ei As Integer = obj_info.delete(id)
        ' These lines are logged whatever delete returned.
        OutLog(" obj_info.delete() ei = " & ei.ToString)
        OutLog(" vid = " & cbId.Text & " limit data deleted")
        OutLog("")
    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click
        ' Only the count is reset; old entries in vid_list stay until later adds overwrite them.
        index = 0
        lstId.Items.Clear()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        ' vid_list has 256 slots, matching MAX_ID. The same VID may be added more than once.
        If index >= MAX_ID Then
            OutLog(" ! vid list overflow")
            Exit Sub
        End If
        If cbId.SelectedIndex < 0 Then
            Exit Sub
        End If
        Dim tmp_id As UInteger = id_list(cbId.SelectedIndex)
        vid_list(index) = tmp_id
        lstId.Items.Add(cbId.Text)
        index += 1
    End Sub

    Private Sub btnS2F45_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS2F45.Click
        ' VIDﾘｽﾄ の各 VID の Limit 定義を送る
        list = New PrilavelLimitList
        For i As Integer = 0 To index - 1
            ' Each VID gets its own DshLimit, which is added to the list and then disposed in the
            ' same pass.
            Dim lmt As New DshLimit(eqid, vid_list(i))
            list.add_limit(lmt)
            lmt.Dispose()
        Next
        Dim send_info As New PrilavelS2F45Send(eqid)
        send_info.set_list(list)

        rsp_list = New PrilavelLimitRspList
        ' 245 is passed as upara and comes back to callback_S2F45, which logs it.
        Dim ei As Integer = send_info.send_s2f45(rsp_list, cback_s2f45, 245)
        OutLog(" send_info.send_S2F45() ei = " & ei.ToString)
    End Sub

    Private Shared Function callback_S2F45(ByVal eqid As Integer, ByVal end_status As Integer, _
                                    ByRef rspinfo As PrilavelLimitRspList, _
                                    ByVal upara As UInteger) As Integer
        DshLog.log("  ! send_class send_S2F45 Callback() end_status = " & end_status.ToString & vbLf)
        DshLog.log("    upara = " & upara.ToString & vbLf)
        ' The response is shown only when end_status is 0, but it is disposed in every case.
        If (end_status = 0) Then
            disp_limit_info.disp_DshLimitRspList(eqid, rspinfo)
        End If
        rspinfo.Dispose()
        Return 0
    End Function

    Private Sub btnS2F47_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS2F47.Click
        Dim send_info As New PrilavelS2F47Send(eqid)
        For i As Integer = 0 To index - 1
            send_info.add_vid(vid_list(i))
        Next

        ' クラス作成
        'userdata = 3 : 指令S2F45
        rsp_s2f48_list = New DshS2F48LimitRspList

        ' 電文の送信
        '                             upara
        Dim ei As Integer = send_info.send_s2f47(rsp_s2f48_list, cback_s2f47, 247)
        OutLog(" send_info.send_S2f47() ei = " & ei.ToString)
    End Sub

    Private Shared Function callback_S2F47(ByVal eqid As Integer, ByVal end_status As Integer, _
                ByRef rspinfo As DshS2F48LimitRspList, ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S2F47 Callback() end_status = " & end_status.ToString & vbLf)
        DshLog.log(" upara = " & upara.ToString & vbLf)
        ' Like callback_S2F45, it displays only on status 0 but always disposes the response and
        ' returns 0.
        If end_status = 0 Then
            disp_limit_info.disp_DshS2F48LimitRspList(eqid, rspinfo)
        End If
        rspinfo.Dispose()
        Return 0
    End Function

    Private Sub init_limit_control()
        ' limit に 3項目指定できるようにする
        ' limit情報表示設定用
        Dim point As New System.Drawing.Point
        ' Each of the three rows holds an ID box at x 25, a lower box at x 89 and an upper box at
        ' x 177. The rows sit at y 54, 78 and 102. Point is a structure, so setting Location
        ' copies it and the same variable can be reused.
        For i As Integer = 0 To 2
            txtIdList(i) = New TextBox
            txtIdList(i).Name = "txtId" & (i + 1).ToString
            txtIdList(i).Width = W_TEXT_LMT
            txtIdList(i).Height = H_TEXT_LMT
            txtIdList(i).TextAlign = HorizontalAlignment.Center
            point.X = LX_ID
            point.Y = LY_ID + i * DY_TEXT_LMT
            txtIdList(i).Location = point
            grpSet.Controls.Add(txtIdList(i))

            txtLowList(i) = New TextBox
            txtLowList(i).Name = "txtLow" & (i + 1).ToString
            txtLowList(i).Width = W_TEXT2_LMT
            txtLowList(i).Height = H_TEXT_LMT
            txtLowList(i).TextAlign = HorizontalAlignment.Center
            point.X = LX_LOW
            point.Y = LY_ID + i * DY_TEXT_LMT
            txtLowList(i).Location = point
            grpSet.Controls.Add(txtLowList(i))

            txtUppList(i) = New TextBox
            txtUppList(i).Name = "txtUpp" & (i + 1).ToString
            txtUppList(i).Width = W_TEXT_LMT
            txtUppList(i).Height = H_TEXT_LMT
            txtUppList(i).TextAlign = HorizontalAlignment.Center
            point.X = LX_UPP
            point.Y = LY_ID + i * DY_TEXT_LMT
            txtUppList(i).Location = point
            grpSet.Controls.Add(txtUppList(i))

        Next
    End Sub

    Private Sub cbId_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbId.SelectedIndexChanged
        refresh_val()
    End Sub

    Private Sub refresh_val()
        Dim cnt As Integer = 0
        ' Sets cbCount to index 0 before reading the stored count.
        cbCount.SelectedIndex = cnt

        Dim cur_vid As UInteger = get_id()
        If (cur_vid = ULong.MaxValue) Then
            Exit Sub
        End If

        obj_info.get(cur_vid)

        ' ここで取得する値は、ノーマル phese
        cnt = obj_info.count
        ' The stored limit count is used directly as the cbCount index.
        cbCount.SelectedIndex = cnt
        Me.clear_limit_text()

        Dim fmt As Integer = obj_info.format
        ' At most three rows are filled; a count of 5 fills rows 0 to 2. Boxes past the count stay
        ' empty because of clear_limit_text above.
        For i As Integer = 0 To Math.Min(cnt, MAX_LMTID) - 1
            txtIdList(i).Text = obj_info.id_list(i).ToString
            txtUppList(i).Text = DshLib.DshPtrToFmtDataString(obj_info.upper_db(i), fmt, 1)
            txtLowList(i).Text = DshLib.DshPtrToFmtDataString(obj_info.lower_db(i), fmt, 1)
        Next
    End Sub
    Private Sub clear_limit_text()
        For i As Integer = 0 To 2
            txtIdList(i).Text = ""
            txtLowList(i).Text = ""
            txtUppList(i).Text = ""
        Next
    End Sub

End Class
