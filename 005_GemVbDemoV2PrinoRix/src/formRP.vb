' Gives one equipment, identified by eqid, a window for its event reports: it lists report IDs
' (RPIDs) and variable IDs (VIDs), logs a report's name, content and linked VIDs, requests report
' data with S6F19, and builds and sends S2F33 report definitions. Load fills both combo boxes
' through setup_list, and get_id repoints obj_info at the selected report before each query reads
' it. An S2F33 definition is built step by step under set_flag: btnNewRpid or btnInit starts it,
' btnInitLink adds one RPID, btnAddVid adds VIDs until the counts are met, and btnS2F33 sends only
' once all reports are complete. Send results arrive in Shared callbacks that only log, plus a
' display for S6F19.
Imports ObdeLia

Public Class formRP

    Sub New()
        InitializeComponent()
    End Sub
#Region "init"
    ''' <summary>
    ''' Must be set before the form loads, because Load and setup_list build their report and VID
    ''' queries from it, and closing uses it to clear this form's slot in formid.fRP.
    ''' </summary>
    Public eqid As Integer  'equipment id

    Private fm As formMain          'formMain インスタンス

    Private Sub formRP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fm = formid.fm
        Top = 0
        ' Puts the window at the top of the screen, just to the right of the main form.
        Left = formid.fm.Left + formid.fm.Width
        ' When the main form's ck_equip() returns true, the S6F19 button and the whole S2F33 group
        ' are disabled for this window.
        If (fm.ck_equip()) Then
            btnS6F19.Enabled = False
            gbS2F33.Enabled = False
        End If

        cbOrder.SelectedIndex = 0   'レポート定義順位
        ' Created with report id 0; get_id later switches it to the selected report through
        ' set_rpid.
        obj_info = New DshReport(eqid, 0)
        setup_list()      ' RPID/VIDリスト作成
        cbOrderP.SelectedIndex = 0  '順位
    End Sub

    Private Sub formRP_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clears this equipment's slot and re-enables btnRp on the main form; post_closing then
        ' tells any open list window that this form is closing.
        formid.fRP(eqid) = Nothing
        formid.fm.btnRp.Enabled = True
        post_closing()
    End Sub
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Close()
    End Sub
#End Region

    '   --------------------------------------------------------------------------------
    '       RPID / VID リストの作成                             2021.12.24
    '       setup_list()
#Region "tid_list_init"
    ''' <summary>
    ''' Capacity handed to get_id_list for both lists, so at most 256 RPIDs and 256 VIDs are loaded.
    ''' </summary>
    Private Const MAX_ID As Integer = 256
    Private id_count As Integer
    ''' <summary>
    ''' id_list and name_list are parallel arrays, and cbId is filled in the same order, so
    ''' cbId.SelectedIndex indexes straight into both.
    ''' </summary>
    Private id_list As UInteger() = New UInteger(MAX_ID - 1) {}
    Private name_list As String() = New String(MAX_ID - 1) {}
    Private obj_info As DshReport
    Private vid_count As Integer
    Private vid_list As UInteger() = New UInteger(MAX_ID - 1) {}
    Private vname_list As String() = New String(MAX_ID - 1) {}
    Private Sub OutLog(ByVal str As String)
        DshLog.log(str & ControlChars.CrLf)
    End Sub

    Private Sub setup_list()
        ' get_id_list fills the arrays and returns how many entries it wrote; only that many
        ' entries are shown.
        id_count = obj_info.get_id_list(id_list, name_list, MAX_ID)
        Dim i As Integer
        cbId.Items.Clear()
        If id_count > 0 Then
            For i = 0 To id_count - 1
                cbId.Items.Add(name_list(i))
            Next
            cbId.SelectedIndex = 0
        End If
        '
        Dim obj_vinfo As New DshV(eqid, 0)
        ' VIDs come from a DshV for the same equipment and fill vid_list and vname_list, which
        ' back cbVid the same way id_list backs cbId.
        vid_count = obj_vinfo.get_id_list(vid_list, vname_list, MAX_ID)
        cbVid.Items.Clear()
        If vid_count > 0 Then
            For i = 0 To vid_count - 1
                cbVid.Items.Add(vname_list(i))
            Next
            cbVid.SelectedIndex = 0
        Else
            cbVid.Text = ""
        End If
    End Sub

    '   --------------------------------------------------------------------------------
    '       該当する RPID を取得
    '       get_id()
    '
    '   [return]
    '       取得したID

    Private Function get_id() As UInteger
        ' set_rpid must run before name, v_count, vid_list or get_content are read, because those
        ' members describe whatever report obj_info currently points at.
        Dim rpid = id_list(cbId.SelectedIndex)
        obj_info.set_rpid(rpid)
        If Not (obj_info.valid) Then
            OutLog("!! rpid invalid")
        Else
            OutLog("** rpid = " & rpid.ToString() & " " & name_list(cbId.SelectedIndex))
        End If
        Return rpid
    End Function

#End Region


    '   --------------------------------------------------------------------------------
    '       RPID 一覧の表示         2021.12.24
    '       btnGetList_Click()
    '
#Region "get_list"
    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        OutLog("----- RPID List -----")
        Dim rpid = get_id()
        ' Reloads id_list and name_list, so the arrays behind cbId are refreshed as a side effect
        ' of printing them.
        Dim n = obj_info.get_id_list(id_list, name_list, MAX_ID)
        For i = 0 To n - 1
            OutLog(" " & DshLib.LeftPad(i.ToString, 3) & ". = " _
                          & DshLib.LeftPad(id_list(i).ToString, 5) _
                          & " " & name_list(i) & ControlChars.Lf)
        Next
    End Sub

#End Region
    Private Sub btnGetContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetContent.Click
        Dim rpid = get_id()
        Dim rspinfo = New PrilavelRpContent(eqid, rpid)
        ' get_content fills rspinfo; a negative return is treated as failure and nothing is
        ' displayed.
        Dim ei = obj_info.get_content(rspinfo)
        If (ei >= 0) Then
            disp_ce_info.disp_DshRpContent(eqid, rspinfo)
        Else
            OutLog(" !! get_content error")
        End If
    End Sub
    Private Sub btnName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnName.Click
        Dim rpid = get_id()
        OutLog(" name = " & obj_info.name)        ' レポート名称
    End Sub

    Private Sub btnGetRpid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetRpid.Click
        OutLog("----- Link VID -----")
        Dim order_no = cbOrder.SelectedIndex
        Dim rpid = get_id()
        ' The order index is zero-based, so with v_count = 3, orders 0 to 2 print a VID and order
        ' 3 logs that it does not exist.
        If order_no >= obj_info.v_count Then
            OutLog(" !! order " & order_no.ToString & " - vid not exists")
        Else
            OutLog(" order-" & order_no.ToString & " vid = " & DshLib.LeftPad(obj_info.vid_list(order_no).ToString, 5) _
                                                 & " " & obj_info.vname_list(order_no))
        End If
    End Sub
    Private Sub getAllRpid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles getAllRpid.Click
        OutLog("----- All Link VID -----")
        Dim rpid = get_id()
        OutLog(" vcount = " + obj_info.v_count.ToString)
        For i = 0 To obj_info.v_count - 1
            OutLog(" " + i.ToString + ". vid=" + DshLib.LeftPad(obj_info.vid_list(i).ToString, 5) + " " + obj_info.vname_list(i))
        Next
    End Sub
#Region "send_S6F19"
    Dim rspinfo As PrilavelRpContent
    ''' <summary>
    ''' The callback is Shared, so it cannot read form fields; eqid and the response object reach it
    ''' as arguments.
    ''' </summary>
    Private Shared cback_s6f19 As New PrilavelCallback.callback_s6f19(AddressOf callback_S6F19)
    Private Sub btnS6F19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS6F19.Click
        ' With no report selected, for example when none is defined, nothing is sent.
        If cbId.SelectedIndex < 0 Then Return
        ' A new response object is made for each send; the callback disposes the instance it is
        ' given once it has logged and displayed it.
        rspinfo = New PrilavelRpContent(eqid)
        Dim r = New PrilavelS6F19Send(eqid)
        Dim rpid = id_list(cbId.SelectedIndex)
        ' The value 619 goes out with the request, and the callback logs whatever upara it
        ' receives.
        Dim ei As Integer = r.send_S6F19(rpid, rspinfo, cback_s6f19, 619)
    End Sub
    Private Shared Function callback_S6F19(ByVal eqid As Integer, ByVal end_status As Integer, ByRef rspinfo As PrilavelRpContent, ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S6F19 Callback() end_status = " & end_status.ToString & ControlChars.Lf)
        DshLog.log(" upara = " & upara.ToString & ControlChars.Lf)
        ' The content is displayed only when end_status is 0, but the response is disposed on
        ' every outcome.
        If end_status = 0 Then disp_ce_info.disp_DshRpContent(eqid, rspinfo)
        rspinfo.Dispose()
        Return 0
    End Function
#End Region
    Dim cur_rpid As UInteger = 0
    Dim newid_flag As Integer = 0 '2021.12.20
    Private Sub btnNewRpid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewRpid.Click
        newid_flag = 1
        ' Keeps the typed RPID for every report in this definition; Convert.ToUInt32 throws on
        ' text that is not a number.
        cur_rpid = Convert.ToUInt32(txtNewRpid.Text)
        ' Number of reports to define; the builder, counters and order selection are reset so a
        ' new definition starts empty.
        rp_count = Convert.ToInt32(txtCount.Text)
        s2f33_info = New DshS2F33Send(eqid)
        set_flag = 1
        cr_count = 0
        cv_count = 0
        cbOrderP.SelectedIndex = 0
    End Sub
    Private Sub btnInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInit.Click
        newid_flag = 0
        rp_count = Convert.ToInt32(txtCount.Text)
        s2f33_info = New DshS2F33Send(eqid)
        set_flag = 1
        cr_count = 0
        cv_count = 0
        cbOrderP.SelectedIndex = 0
        ' Starts from the selected RPID; btnInitLink re-reads the selection for each report while
        ' newid_flag is 0.
        cur_rpid = id_list(cbId.SelectedIndex)
    End Sub
    '   --------------------------------------------------------------------------------
    '       Link vid 初期化             2021.12.25
    '       btnInitLink_Click()
    Dim set_flag As Integer = 0
    ''' <summary>
    ''' set_flag drives the builder: 0 = not started, 1 = ready for the next RPID, 2 = adding VIDs
    ''' to the current report, 3 = all reports complete; cr_count counts finished reports and
    ''' cv_count counts VIDs in the current one.
    ''' </summary>
    Dim rp_count As Integer = 0
    Dim cr_count As Integer = 0
    Dim v_count As Integer = 0
    Dim cv_count As Integer = 0
    Private Sub btnInitLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInitLink.Click
        If (set_flag = 0) Then
            OutLog(" !! do rpid list reset")
        Else
            ' VIDs per report for this report only; this field is separate from obj_info.v_count.
            v_count = Convert.ToInt32(txtVidCount.Text)
            ' Each report takes the RPID selected in cbId; a new-RPID list keeps the typed one.
            If newid_flag = 0 Then cur_rpid = id_list(cbId.SelectedIndex)
            s2f33_info.add_rpid(cur_rpid)     'RPID
            set_flag = 2
            cv_count = 0                    'vid set count
            ' Points the order box at the report just added, so btnAddVid attaches the following
            ' VIDs to it.
            cbOrderP.SelectedIndex = cr_count   'order: the report being filled
            lstVid.Items.Clear()
        End If
    End Sub
    Private Sub btnAddVid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddVid.Click
        If (set_flag <> 2) Then
            OutLog(" !! do Link init")
        Else
            Dim new_vid = vid_list(cbVid.SelectedIndex)
            Dim p_order = cbOrderP.SelectedIndex
            ' p_order is the report's position in s2f33_info, which matches the order in which
            ' add_rpid was called.
            s2f33_info.add_vid(p_order, new_vid)
            lstVid.Items.Add(cbVid.Text)
            cv_count = cv_count + 1
            ' Example with rp_count = 2 and v_count = 3: the third add sets cr_count to 1 and
            ' returns to state 1; after another link init and three more adds, cr_count reaches 2
            ' and the state becomes 3.
            If (cv_count >= v_count) Then
                cr_count = cr_count + 1
                If (cr_count >= rp_count) Then
                    set_flag = 3
                Else
                    cv_count = 0
                    cbOrderP.SelectedIndex = 0
                    set_flag = 1
                End If
            Else
            End If
        End If
    End Sub
#Region "send_s2f33"
    Private drack As Integer = 0
    Private s2f33_info As DshS2F33Send
    Private Shared cback_s2f33 As New PrilavelCallback.callback_s2f33(AddressOf callback_S2F33)

    Private Sub btnS2F33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F33.Click
        ' Saved before sending so the same report can be selected again after setup_list reloads
        ' the combo box.
        Dim cur_id = cbId.SelectedIndex
        If (set_flag <> 3) Then
            OutLog(" !! not set all yet")
        Else
            Dim ei = s2f33_info.send_s2f33(drack, cback_s2f33, 233)
            OutLog(" send_info.send_S2F33() ei = " + ei.ToString)
            If (ei = 0) Then
                ' One DshReport is reused for all reports; its rpid is switched to each report in
                ' turn before set_rp_link is called.
                Dim rinfo = New DshReport(eqid, s2f33_info.list(0).rpid)
                For i = 0 To rp_count - 1
                    rinfo.rpid = s2f33_info.list(i).rpid
                    ' VID(Link)設定
                    Dim v_list(2048) As Integer
                    For j = 0 To s2f33_info.list(i).count - 1
                        v_list(j) = CType(s2f33_info.list(i).v_list(j), Integer)
                    Next
                    ' Writes the sent VID links into the local report definition only when the
                    ' send returned 0.
                    ei = rinfo.set_rp_link(s2f33_info.list(i).count, v_list)
                    OutLog(" report.set_rp_link() ei=" + ei.ToString)
                Next
            End If
            ' Reloads both lists so the changes show, then restores the saved selection, or
            ' selects the last entry when a new RPID was typed.
            setup_list()
            If (newid_flag = 0) Then    ' 2021.12.
                cbId.SelectedIndex = cur_id
            Else
                cbId.SelectedIndex = id_count - 1 ' for add 
            End If
        End If
    End Sub
    Private Shared Function callback_S2F33(ByVal eqid As Integer, ByVal end_status As Integer, ByRef drack As Integer, ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S2F33 Callback() end_status = " + end_status.ToString + ControlChars.Lf)
        DshLog.log(" upara = " + upara.ToString + ControlChars.Lf)
        If (end_status = 0) Then DshLog.log(" drack = " + drack.ToString)
        Return 0
    End Function
#End Region


    ''' <summary>
    ''' Builds a definition from every loaded RPID and its locally linked VIDs; add_vid uses i
    ''' because the RPIDs are added in the same order.
    ''' </summary>
    Private Sub btnS2F33AllSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F33AllSend.Click
        s2f33_info = New DshS2F33Send(eqid)
        For i = 0 To id_count - 1
            Dim rinfo = New DshReport(eqid, id_list(i))
            s2f33_info.add_rpid(id_list(i))
            For j = 0 To rinfo.v_count - 1
                s2f33_info.add_vid(i, rinfo.vid_list(j))
            Next
        Next
        Dim ei = s2f33_info.send_s2f33(drack, cback_s2f33, 233)
        OutLog("  send_info.send_S2F33() ei = " + ei.ToString)
    End Sub
    Private Sub btnS2F33AllDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F33AllDel.Click
        ' Sends an S2F33 with no reports added; in SECS-II an empty list asks the equipment to
        ' delete all report definitions.
        s2f33_info = New DshS2F33Send(eqid)
        Dim ei = s2f33_info.send_s2f33(drack, cback_s2f33, 233)
        OutLog("  send_info.send_S2F33() ei = " + ei.ToString)
    End Sub
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        setup_list()
    End Sub

#Region "disp_list form操作"
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' When message 3019 arrives, the list-window reference is dropped and its button
        ' re-enabled, so another list window can be opened.
        Select Case m.Msg
            Case 3019
                btnShowDgv.Enabled = True
                f_dgv = Nothing
            Case Else
                '他のメッセージは通常通り処理
        End Select
        ' Every message, 3019 included, still goes on to the base handler.
        MyBase.WndProc(m)
    End Sub
    '   --------------------------------------------------------------------------------
    '       リスト内容の表示                            2021.12.24
    '       btnShowDgv_Click()

    Dim f_dgv As formDgv = Nothing

    ''' <summary>
    ''' Only one list window is open at a time: the button stays disabled until message 3019
    ''' re-enables it.
    ''' </summary>
    Private Sub btnShowDgv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowDgv.Click
        f_dgv = New formDgv
        f_dgv.f_caller = Me
        f_dgv.set_XDGV(5)     '2020.10.25
        btnShowDgv.Enabled = False
        f_dgv.Show()
    End Sub

    Private Sub post_closing()
        If (f_dgv IsNot Nothing) Then
            ' The open list window is signalled through its close_flag.
            f_dgv.close_flag = 1
        End If
    End Sub

    Private disp_DshTMsg As disp_DshTMsg = Nothing
#End Region

End Class
