' A per-equipment window (eqid) that inspects and drives CEID settings through DshCE and the
' ObdeLia send classes. It lists CEIDs and linked RPIDs, switches CEIDs on or off, and reads CE
' content. On the host side it sends S2F37, S6F15 and S2F35; S2F35 link lists are built step by
' step through a set_flag state machine (1, then 2, then 3). On the equipment side it sends S6F11
' once, or repeatedly from timer1. Each send is either asynchronous with a shared callback or a
' blocking send_wait, chosen by fm.get_send_mode(). Shared s6f11 flags gate the timer, and the
' callback or worker thread updates the counter by messaging the handle stored in h_ce, which
' WndProc handles.
Imports System.Windows.Forms
Imports ObdeLia
Partial Public Class formCE
    Public Shared disp_ce_mode As Int32 = 1         ' ce情報の表示方法 0=eqid内で一箇所、1=ce毎の別ウインドウ

    Public eqid As Int32                            ' 機器番号
    Dim fm As formMain                              ' 親Formクラス
    Dim id_count As Int32                           ' id_list数
    ''' <summary>
    ''' Capacity passed to get_id_list for all four parallel arrays below; cbId and cbRpId items are
    ''' added in array order, so a combo's SelectedIndex indexes its id and name arrays directly.
    ''' </summary>
    Const MAX_ID As Int32 = 1024                    ' id_listの最大数
    Dim id_list(MAX_ID - 1) As UInteger             ' id_list
    Dim name_list(MAX_ID - 1) As String             ' name_list
    Dim obj_info As ObdeLia.DshCE               ' DshCEオブジェクト
    ''' <summary>
    ''' Shared across all instances and set in Load, so it holds the handle of whichever formCE
    ''' loaded last; the shared callbacks and the worker thread use it as the target for
    ''' WM_s6f11_count.
    ''' </summary>
    Private Shared h_ce As IntPtr                   ' formCEのHandle

    Dim rpid_count As Int32 = 0                     ' rpid_list数
    Dim rpid_list(MAX_ID - 1) As UInteger           ' rpid_list
    Dim rpname_list(MAX_ID - 1) As String           ' rpname_list
    Public next_ceid As UInteger                    ' RCMDで参照される次のCEID
    Public next_ce_name As String                   ' RCMDで参照される名前
    Dim erack As Int32 = 0                          ' s2f37用受信データ
    Dim s2f37_info As ObdeLia.PrilavelS2F37Send      ' s2f37 送信クラス
    Dim rspinfo As ObdeLia.PrilavelCeContent         ' S6F15の応答 DshCeContent 
    ''' <summary>
    ''' State of the step-by-step S2F35 build: 0 not started, 1 waiting for a CEID, 2 adding RPIDs
    ''' to the current CEID, 3 ready to send.
    ''' </summary>
    Dim set_flag As Int32 = 0                       ' s2f35 ThreadCheck
    Dim ce_count As Int32 = 0                       ' s2f35 設定するCEID数
    Dim c_count As Int32 = 0                        ' s2f35 設定済みCEID数
    Dim rp_count As Int32                           ' s2f35 設定するRPID(Link)数
    Dim r_count As Int32 = 0                        ' s2f35 設定済みRPID数
    Dim lrack As Int32 = 0                          ' lrack
    Dim s2f35_info As ObdeLia.PrilavelS2F35Send      ' s2f35 送信クラス

    ''' <summary>
    ''' Holding the delegates in shared fields keeps them reachable while the class is loaded, and
    ''' the same instance is passed to every asynchronous send.
    ''' </summary>
    Private Shared cback_s2f37 As PrilavelCallback.callback_s2f37 = AddressOf callback_S2F37
    Private Shared cback_s6f15 As PrilavelCallback.callback_s6f15 = AddressOf callback_S6F15
    Private Shared cback_s2f35 As PrilavelCallback.callback_s2f35 = AddressOf callback_S2F35
    Private Shared cback_s6f11 As PrilavelCallback.callback_s6f11 = AddressOf callback_NotifyEvent

    ''' <summary>
    ''' These three flags are shared, so the timer, the callback and the worker thread all see the
    ''' same values; end_flag is the gate that lets one S6F11 be in flight at a time.
    ''' </summary>
    Private Shared s6f11_loop_flag As Int32 = 0         ' s6f11連続送信中 1:yes
    Private Shared s6f11_end_flag As Int32 = 0          ' s6f11完了 0:not-end, 1:end
    Private Shared s6f11_count As Int32 = 0             ' s6f11回数

    Private f_dgv As formDgv = Nothing              ' formDgv
    Private disp_DshTMsg As disp_DshTMsg = Nothing  ' DshTMsg表示クラス

    ' ------------------------------------------------------------
    ' 初期化
    ' ------------------------------------------------------------
    Private Sub formCE_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        '  親情報取得
        fm = formMain.fm
        '  formCE位置設定
        Me.Top = 0
        ' Places the window at the top of the screen, just right of the main form.
        Me.Left = fm.Left + fm.Width
        '  Setup Data
        h_ce = Me.Handle
        ' Equipment side: host-only send controls are disabled and the continuous S6F11 controls
        ' get defaults (first cbFixed item, which advances the CEID each tick; fourth interval
        ' item; limit "0", meaning no limit).
        If fm.ck_equip() Then
            btnS2F35.Enabled = False
            btnS2F37.Enabled = False
            btnS6F15.Enabled = False
            gbS2F35.Enabled = False
            labS6F15.Enabled = False
            cbFixed.SelectedIndex = 0
            cbInterval.SelectedIndex = 3
            txtLimit.Text = "0"
        Else                ' Host
            ' Host side cannot send S6F11 events from this window.
            gbS6F11.Enabled = False
        End If
        ' Index 1 is ON because set_enabled and S2F37 treat index 0 as OFF and any other index as
        ' ON.
        cbOnOff.SelectedIndex = 1                       ' ON(1)
        cbOrder.SelectedIndex = 0                       '  0
        ' Created with ceid 0; get_id retargets it to the selected CEID before each use.
        obj_info = New DshCE(eqid, 0)
        '  Setup CE Info
        Call setup_list()                               ' update id/name_list()
        '  S2F37
        cbTarget.SelectedIndex = 0
        '  S2F35
        cbOrderP.SelectedIndex = 0
        ' A send object exists from the start, but the link buttons stay blocked until btnInit
        ' sets set_flag to 1.
        s2f35_info = New ObdeLia.PrilavelS2F35Send(eqid)
    End Sub

    Private Sub formCE_FormClosing( _
        ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles MyBase.FormClosing

        ' Stopping the timer first keeps a tick from sending after the window starts closing.
        timer1.Enabled = False
        ' Clears this equipment's slot in formid.fCE and re-enables the main form's button that
        ' opens this window.
        formid.fCE(eqid) = Nothing
        fm.btnCe.Enabled = True

        post_closing()
    End Sub

    ' ------------------------------------------------------------
    ' 閉じる
    ' ------------------------------------------------------------
    Private Sub btnQuit_Click(sender As Object, e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    ' ------------------------------------------------------------
    ' Log出力
    ' ------------------------------------------------------------
    Private Sub OutLog(str As String)
        ' Every line written here gets a trailing vbLf; callers that append their own vbLf produce
        ' an extra blank line.
        DshLog.log(str & vbLf)
    End Sub

    ' -----------------------------------------------------------------------
    ' id_listのセットアップ
    ' -----------------------------------------------------------------------
    Private Sub setup_list()
        '  ceid list setup 
        id_count = obj_info.get_id_list(id_list, name_list, MAX_ID)
        ' Rebuilt from the freshly fetched list; with no CEIDs the combo stays empty and has no
        ' selection.
        cbId.Items.Clear()
        If id_count > 0 Then
            For i As Int32 = 0 To id_count - 1
                cbId.Items.Add(name_list(i))
            Next
            cbId.SelectedIndex = 0
        End If
        '  リンクRPIDリスト取得
        Dim r As ObdeLia.DshReport = New ObdeLia.DshReport(eqid)
        ' The RPID combo is filled from DshReport for this equipment, in the same order as
        ' rpid_list.
        rpid_count = r.get_id_list(rpid_list, rpname_list, MAX_ID)
        cbRpid.Items.Clear()
        If rpid_count > 0 Then
            For i As Int32 = 0 To rpid_count - 1
                cbRpId.Items.Add((rpname_list(i)))
            Next
            cbRpId.SelectedIndex = 0
        Else
            ' With no reports the combo text is cleared, so no RPID shows as selected.
            cbRpId.Text = ""
        End If
    End Sub

    ' -----------------------------------------------------------------------
    ' ceidの取得 obj_info set
    ' -----------------------------------------------------------------------
    Private Function get_id() As UInteger
        ' Reads the CEID for the current combo position and points obj_info at it; every button
        ' that reads obj_info properties calls this first. The CEID is returned even when obj_info
        ' reports it invalid, and callers continue anyway.
        Dim ceid As UInteger = id_list(cbId.SelectedIndex)
        obj_info.set_ceid(ceid)
        If obj_info.valid = False Then
            OutLog("!! ceid invalid")
        Else
            OutLog("** ceid = " & ceid.ToString & " " & name_list(cbId.SelectedIndex))
        End If
        Return ceid
    End Function

    ' -----------------------------------------------------------------------
    ' ceidの一覧を表示する
    ' -----------------------------------------------------------------------
    Private Sub btnGetList_Click(sender As Object, e As System.EventArgs) Handles btnGetList.Click
        OutLog("----- CEID List -----")
        Dim ceid As UInteger = get_id()
        Dim cid As Int32
        ' The fetch refills id_list and name_list, and the loop uses the count from this fetch
        ' rather than id_count.
        cid = obj_info.get_id_list(id_list, name_list, MAX_ID)
        For i As Int32 = 0 To cid - 1
            Me.OutLog("   " & DshLib.LeftPad(i.ToString, 3) & ". = " & DshLib.LeftPad(id_list(i).ToString, 5) & " " & name_list(i) & vbLf)
        Next
    End Sub

    ' ------------------------------------------------------------
    ' name名の取得 
    ' ------------------------------------------------------------
    Private Sub btnName_Click(sender As Object, e As System.EventArgs) Handles btnName.Click
        Dim ceid As UInteger = get_id()
        OutLog("    name = " & System.Convert.ToString(obj_info.name))
    End Sub

    ' -----------------------------------------------------------------------
    ' ceid ON/OFF設定
    ' -----------------------------------------------------------------------
    Private Sub btnSetEnable_Click(sender As Object, e As System.EventArgs) Handles btnSetEnable.Click
        OutLog("----- ceed set (on/off) -----")
        Dim ceid As UInteger = get_id()
        ' Combo index 0 means OFF; any other index means ON.
        Dim enabled As Boolean = If(cbOnOff.SelectedIndex = 0, False, True)
        obj_info.set_enabled(enabled)
        If enabled = True Then
            OutLog("    ON")
        Else
            OutLog("    OFF")
        End If
    End Sub
    ' -----------------------------------------------------------------------
    ' ceid ON/OFF取得
    ' -----------------------------------------------------------------------
    Private Sub btnGetEnabled_Click(sender As Object, e As System.EventArgs) Handles btnGetEnabled.Click
        OutLog("----- ceed get (on/off) -----")
        Dim ceid As UInteger = get_id()
        Dim onoff As String
        If obj_info.enabled = True Then
            onoff = "    ON"
        Else
            onoff = "    OFF"
        End If
        OutLog(onoff)
    End Sub

    ' -----------------------------------------------------------
    ' rpid_list(順番)
    ' -----------------------------------------------------------
    Private Sub btnGetRpid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnGetRpid.Click

        OutLog("----- Link RPID -----")
        Dim order As Int32 = cbOrder.SelectedIndex
        Dim ceid As UInteger = get_id()

        ' order is a zero-based position in the CEID's linked report list, e.g. rp_count 2 accepts
        ' orders 0 and 1, and order 2 logs "not exists".
        If order >= obj_info.rp_count Then
            OutLog("  !! order " & order.ToString & " - rpid not exists")
        Else
            OutLog("  order-" & order.ToString & " rpid = " & DshLib.LeftPad(obj_info.rpid_list(order).ToString, 5) & " " & obj_info.rpname_list(order))
        End If

    End Sub
    Private Sub getAllRpid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles getAllRpid.Click
        OutLog("----- All Link RPID -----")
        Dim ceid As UInteger = get_id()
        OutLog("   rpcount = " & obj_info.rp_count.ToString)
        For i As Int32 = 0 To obj_info.rp_count - 1
            OutLog("  " & i.ToString & ".  rpid=" & DshLib.LeftPad(obj_info.rpid_list(i).ToString, 5) & " " & obj_info.rpname_list(i))
        Next
    End Sub
    ' -----------------------------------------------------------------------
    ' ﾘﾝｸRPID数取得
    ' -----------------------------------------------------------------------
    Private Sub btnCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCount.Click

        Dim ceid As UInteger = get_id()
        OutLog("  rp_count = " & obj_info.rp_count.ToString)

    End Sub

    '------------------------------------------------------------------------
    ' ceコンテント取得 s6f15
    '------------------------------------------------------------------------
    Private Sub btnGetContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetContent.Click

        Dim ceid As UInteger = get_id()

        Dim ce_content As ObdeLia.PrilavelCeContent = New ObdeLia.PrilavelCeContent
        ' get_content returns 0 on success; content is shown only then, but the object is disposed
        ' either way.
        Dim ei As Int32 = obj_info.get_content(ce_content)
        OutLog("  get_content() ei=" & ei.ToString)
        If ei = 0 Then
            ' DshCeContent表示
            disp_ce_info.disp_DshCeContent(eqid, ce_content)
        End If

        ce_content.Dispose()

    End Sub

    ' ------------------------------------------------------------
    ' ＣＥイベントレポート有効/無効要求
    ' ------------------------------------------------------------
    Private Sub btnS2F37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F37.Click

        ' Target index 0 gives flag 1, which adds only the selected CEID; any other index sends
        ' with no CEID added.
        Dim ceid_flag As Int32 = If(cbTarget.SelectedIndex = 0, 1, 0)   ' 0=個別, 1=全部
        ' A new send object per click, so CEIDs added by earlier clicks do not accumulate.
        s2f37_info = New ObdeLia.PrilavelS2F37Send(eqid)
        If (ceid_flag > 0) Then
            Dim ceid As UInteger = id_list(cbId.SelectedIndex)
            s2f37_info.add_ceid(ceid)
        End If
        ' The on/off combo index is sent directly as ceed: 0 for OFF, 1 for ON.
        Dim ceed As Int32 = cbOnOff.SelectedIndex
        If fm.get_send_mode() = 0 Then
            ' Returns at once; the reply reaches callback_S2F37, which logs 237 as upara. The
            ' return code is not logged on this path.
            Dim ei As Int32 = s2f37_info.send(ceed, erack, cback_s2f37, 237)
        Else
            ' Blocks until the reply arrives, and erack is filled through the ByRef argument.
            Dim ei As Int32 = s2f37_info.send_wait(ceed, erack)
            OutLog("  S2F37 send_wait() ei=" & ei.ToString)
            If ei = 0 Then
                OutLog("    erack = " & erack.ToString)
            End If
        End If

    End Sub

    ' S2F37 callback
    Private Shared Function callback_S2F37(ByVal eqid As Int32, _
                                           ByVal end_status As Int32, _
                                           ByRef erack As Int32, _
                                           ByVal upara As UInteger) As Int32

        ' Shared, so it cannot touch instance fields or controls; it only logs, and erack is
        ' logged only when end_status is 0.
        DshLog.log("  ! send_class send_S2F37 Callback() end_status = " & end_status.ToString & vbLf)
        DshLog.log("    upara = " & upara.ToString & vbLf)
        If end_status = 0 Then
            DshLog.log("    erack   = " & erack.ToString)
        End If
        Return 0
    End Function

    ' ------------------------------------------------------------
    ' ceコンテント取得要求 s6f15
    ' ------------------------------------------------------------
    Private Sub btnS6F15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS6F15.Click

        ' Kept in a field so the reply object outlives the click when the asynchronous path is
        ' used; callback_S6F15 disposes it.
        rspinfo = New ObdeLia.PrilavelCeContent(eqid)        ' S6F15応答
        Dim ceid As UInteger
        Dim s6f15_info As ObdeLia.PrilavelS6F15Send = New ObdeLia.PrilavelS6F15Send(eqid)
        ceid = id_list(cbId.SelectedIndex)
        If fm.get_send_mode() = 0 Then
            ' Asynchronous: the content is displayed later by callback_S6F15, which receives 615
            ' as upara.
            Dim ei As Int32 = s6f15_info.send(ceid, rspinfo, cback_s6f15, 615)
        Else
            Dim ei As Int32 = s6f15_info.send_wait(ceid, rspinfo)
            OutLog("  S6F15 send_wait() ei = " & ei.ToString)
            If ei = 0 Then
                disp_ce_info.disp_DshCeContent(eqid, rspinfo)
            End If
        End If
        ' Disposed as soon as send or send_wait returns, on both paths.
        s6f15_info.Dispose()
    End Sub
    ' S6F15応答
    Private Shared Function callback_S6F15(ByVal eqid As Int32, _
                                           ByVal end_status As Int32, _
                                           ByRef rspinfo As PrilavelCeContent, _
                                           ByVal upara As UInteger) As Int32

        DshLog.log("  ! send_class send_S6F15 Callback() end_status = " & end_status.ToString & vbLf)
        DshLog.log("    upara = " & upara.ToString & vbLf)
        If end_status = 0 Then
            ' Content is shown only for end_status 0, but rspinfo is disposed in every case.
            disp_ce_info.disp_DshCeContent(eqid, rspinfo)
        End If

        rspinfo.Dispose()
        Return 0
    End Function

    ' ------------------------------------------------------------
    ' ceid Link Event Report ( s2f35 )
    ' ------------------------------------------------------------
    '  CEID数送信
    Private Sub btnInit_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnInit.Click
        ' Starts a new build. Trace for ce_count 2: Init sets state 1; InitLink with 2 links sets
        ' state 2; two AddRpid clicks finish the first CEID and return to state 1; InitLink with 1
        ' link and one AddRpid make c_count 2 and set state 3. Non-numeric text makes
        ' Convert.ToInt32 throw.
        ce_count = Convert.ToInt32(txtCount.Text)
        s2f35_info = New ObdeLia.PrilavelS2F35Send(eqid)
        set_flag = 1
        c_count = 0
        r_count = 0
        cbOrderP.SelectedIndex = 0
    End Sub
    '   リンクするRPID数を送信
    Private Sub btnInitLink_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles btnInitLink.Click

        ' A CEID can only be added while the build waits for one.
        If set_flag <> 1 Then
            OutLog(" !! do ceid list reset")
            Exit Sub
        End If

        rp_count = Convert.ToInt32(txtRpidCount.Text)
        ' The selected CEID becomes entry number c_count, since entries are added in order.
        Dim ceid As UInteger = id_list(cbId.SelectedIndex)
        s2f35_info.add_ceid(ceid)
        ' ここでは、RP数が0の場合チェックしない
        If rp_count = 0 Then
            ' With zero links the current entry's link count is set to 0 and the build is marked
            ' complete without adding further CEIDs.
            r_count = 0
            s2f35_info.list(c_count).count = 0
            set_flag = 3
        Else
            set_flag = 2
        End If

        ' 初期化
        r_count = 0
        ' cbOrderP shows the position of the next RPID; it starts at 0 for each CEID.
        cbOrderP.SelectedIndex = 0              ' set_rp_linkの0から 
        lstRPID.Items.Clear()
    End Sub
    '   RPID追加
    Private Sub btnAddRpid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRpid.Click
        If set_flag <> 2 Then
            OutLog("  !! do Link init")
            Exit Sub
        End If

        ' The RPID comes from the position selected in cbRpid and is appended to the current entry
        ' c_count.
        Dim rpid As UInteger = rpid_list(cbRpid.SelectedIndex)
        s2f35_info.add_rpid(c_count, rpid)
        lstRpid.Items.Add((cbRpid.Text))

        ' Once the current CEID has rp_count links, the build moves to the next CEID, or to state
        ' 3 after ce_count CEIDs; otherwise the order combo advances to the next position.
        r_count = r_count + 1
        If r_count >= rp_count Then
            c_count = c_count + 1
            If c_count >= ce_count Then
                set_flag = 3        ' complete
            Else                    ' next ceid
                r_count = 0
                cbOrderP.SelectedIndex = 0      ' set_rp_linkの0から 
                set_flag = 1        ' start ceid
            End If
        Else
            cbOrderP.SelectedIndex = r_count
        End If
    End Sub
    ' ------------------------------------------------------------
    ' ＣＥイベントレポートリンク要求
    ' ------------------------------------------------------------
    Private Sub btnS2F35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F35.Click
        ' Sending is allowed only after the build has reached state 3.
        If set_flag <> 3 Then
            OutLog("  !! not set all yet")
            Exit Sub
        End If

        Dim ei As Int32
        If fm.get_send_mode() = 0 Then
            ' Asynchronous send; the callback logs lrack, and 235 is logged as upara.
            ei = s2f35_info.send(lrack, cback_s2f35, 235)
            OutLog("  send_class.send_S2F35() ei = " & ei.ToString)
        Else
            ei = s2f35_info.send_wait(lrack)
            OutLog("  S2F35 send_wait() ei = " & ei.ToString)
            OutLog("    lrack = " & lrack.ToString)
        End If
        ' ei here is the send or send_wait return, not lrack. On 0, each entry's links are also
        ' applied to the local DshCE through set_ce_link.
        If ei = 0 Then
            ' One DshCE is created for the first entry's CEID and retargeted per entry instead of
            ' being created per entry.
            Dim ce_obj As ObdeLia.DshCE = New ObdeLia.DshCE(eqid, s2f35_info.list(0).ceid)
            For i As Int32 = 0 To s2f35_info.count - 1
                ce_obj.ceid = s2f35_info.list(i).ceid
                ' Sized from the entry's link count; a count of 0 gives Dim r_list(-1), which is
                ' an empty array, so set_ce_link gets zero links.
                Dim r_list(s2f35_info.list(i).count - 1) As Integer
                For k As Int32 = 0 To s2f35_info.list(i).count - 1
                    r_list(k) = CInt(s2f35_info.list(i).rp_list(k))
                Next
                ei = ce_obj.set_ce_link(s2f35_info.list(i).count, r_list)
                OutLog("  ce_obj.set_rp_link() ei=" & ei.ToString)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same shape as callback_S2F37: it logs end_status, upara and, on success, lrack.
    ''' </summary>
    Private Shared Function callback_S2F35(ByVal eqid As Int32, _
                                           ByVal end_status As Int32, _
                                           ByRef lrack As Int32, _
                                           ByVal upara As UInteger) As Int32

        DshLog.log("  ! send_class send_S2F35 Callback() end_status = " & end_status.ToString & vbLf)
        DshLog.log("    upara = " & upara.ToString & vbLf)
        If end_status = 0 Then
            DshLog.log("    lrack   = " & lrack.ToString)
        End If
        Return 0
    End Function
    ' ------------------------------------------------------------
    ' ceid全リンクイベント送信 s2f35
    ' ------------------------------------------------------------
    Private Sub btnS2F35AllSend_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles btnS2F35AllSend.Click

        ' Builds one entry per known CEID, in id_list order, so entry i matches add_ceid call i.
        ' Each entry's links are read from the local DshCE link list.
        s2f35_info = New ObdeLia.PrilavelS2F35Send(eqid)
        Dim ce_obj As ObdeLia.DshCE
        For i As Int32 = 0 To id_count - 1
            s2f35_info.add_ceid(id_list(i))
            ce_obj = New ObdeLia.DshCE(eqid, id_list(i))
            For j As Int32 = 0 To ce_obj.rp_count - 1
                s2f35_info.add_rpid(i, ce_obj.rpid_list(j))
            Next
        Next

        Dim ei As Int32
        ' The local links are not reapplied afterwards, since they were the source of this
        ' message.
        If fm.get_send_mode() = 0 Then
            ei = s2f35_info.send(lrack, cback_s2f35, 235)
            OutLog("  send_class.send_S2F35() ei = " & ei.ToString)
        Else
            ei = s2f35_info.send_wait(lrack)
            OutLog("  S2F35 send_wait() ei = " & ei.ToString)
            OutLog("    lrack = " & lrack.ToString)
        End If

    End Sub

    ' ------------------------------------------------------------
    ' ｉｄリフレッシュ
    ' ------------------------------------------------------------
    Private Sub btnRefresh_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Reloads both combos, e.g. after links or reports changed elsewhere.
        setup_list()
    End Sub

    ' ------------------------------------------------------------
    ' イベント通知テスト s6f11
    ' ------------------------------------------------------------
    Private Sub btnNEvent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNEvent.Click
        ' The CEID is read before branching, so both paths send the same selection.
        Dim ceid As UInteger = id_list(cbId.SelectedIndex)
        ' In sync mode send_wait blocks, so it runs on a new thread to keep the window responsive;
        ' the CEID is boxed into the Start argument.
        If fm.get_send_mode() = 1 Then              ' 0:future 1:sync
            '  Synchronized mode
            Dim EventThread As System.Threading.Thread = New System.Threading.Thread(AddressOf s6f11_thread)
            EventThread.Start(ceid)
        Else
            '  Normal mode
            Dim s6f11_info As ObdeLia.DshS6F11Send = New ObdeLia.DshS6F11Send(eqid, ceid)
            ' Asynchronous: the result reaches callback_NotifyEvent with 611 as upara.
            Dim ei As Int32 = s6f11_info.send(cback_s6f11, 611)
            OutLog("  send_s6f11() ceid  = " & ceid.ToString & _
                         "  " & name_list(cbId.SelectedIndex))
            OutLog("    ei = " & ei.ToString)
        End If


    End Sub
    ' GEM_S6F11_EVENT_REPORTのスレッド呼び出し
    Private Sub s6f11_thread(ByVal para As Object)

        ' Unboxes the CEID passed to Thread.Start.
        Dim ceid As UInteger = CType(para, UInt32)
        Dim ce_obj As ObdeLia.DshCE = New ObdeLia.DshCE(eqid, ceid)
        Dim s6f11_info As ObdeLia.DshS6F11Send = New ObdeLia.DshS6F11Send(eqid, ceid)
        ' Blocks this worker thread until the send completes.
        Dim ei As Int32 = s6f11_info.send_wait(ceid)
        OutLog("  S6F11 send_wait() ceid =" & ceid.ToString & "  " & ce_obj.name)
        OutLog("    ei = " & ei.ToString)

        If ei = 0 Then
            ' SendMessage to the stored handle makes WndProc update the count textbox on the
            ' window's own thread instead of this worker thread.
            s6f11_count = s6f11_count + 1
            dsh_lib.SendMessage(h_ce, wm_msg.WM_s6f11_count, 0, 0)

            ' Content is fetched and shown only when the main form's CE display mode is 1.
            If formMain.fm.get_ce_disp_mode() = 1 Then      ' 0:イベント通知なし 1:情報を出力 
                Dim ce_content As ObdeLia.PrilavelCeContent = New ObdeLia.PrilavelCeContent()
                ei = ce_obj.get_content(ce_content)
                If ei = 0 Then
                    disp_ce_info.disp_DshCeContent(eqid, ce_content)
                End If
            End If
        End If

        ' Set whatever the result, so the timer can start the next send even after a failure.
        s6f11_end_flag = 1      ' end flag

        ce_obj.Dispose()
        s6f11_info.Dispose()

    End Sub

    ' callback GEM_S6F11_EVENT_REPORT
    Private Shared Function callback_NotifyEvent(ByVal eqid As Int32, _
                                                 ByVal end_status As Int32, _
                                                 ByVal ceid As UInteger, _
                                                 ByVal upara As UInteger) As Int32

        DshLog.log("  ! GemNotifyEventCallback() end_status = " & end_status.ToString & vbLf)
        ' Created with only eqid, then given the CEID, so ce_obj.name can be logged.
        Dim ce_obj As ObdeLia.DshCE = New ObdeLia.DshCE(eqid)
        ce_obj.ceid = ceid
        DshLog.log("    ceid = " & ceid.ToString & "  " & ce_obj.name & vbLf)

        ' Only a successful send counts toward s6f11_count and the limit checked in timer1_Tick.
        If end_status = 0 Then
            s6f11_count = s6f11_count + 1
            dsh_lib.SendMessage(h_ce, wm_msg.WM_s6f11_count, 0, 0)

            If formMain.fm.get_ce_disp_mode() = 1 Then    ' 0:イベント通知なし 1:情報を出力
                Dim ce_content As ObdeLia.PrilavelCeContent = New ObdeLia.PrilavelCeContent()
                Dim ei As Int32 = ce_obj.get_content(ce_content)
                If ei = 0 Then
                    disp_ce_info.disp_DshCeContent(eqid, ce_content)
                End If
            End If
        End If

        ' Reopens the timer gate, as in s6f11_thread.
        s6f11_end_flag = 1      ' end flag

        DshLog.log(vbLf)
        ce_obj.Dispose()    ' リソース解放

        Return 0

    End Function

    ''' <summary>
    ''' Toggles continuous S6F11 sending, driven by timer1.
    ''' </summary>
    Private Sub btnContS6F11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContS6F11.Click

        If s6f11_loop_flag = 1 Then     ' 送信中なら 停止
            timer1.Enabled = False
            s6f11_loop_flag = 0
            btnContS6F11.Text = "連続送信開始"
        Else                            ' 停止中なら開始
            ' Starting resets the count shown and used by the limit check.
            s6f11_count = 0
            txtS6F11Count.Text = s6f11_count.ToString
            btnContS6F11.Text = "連続送信停止"
            s6f11_loop_flag = 1
            ' Pre-opening the gate lets the first tick send without waiting for a completion.
            s6f11_end_flag = 1
            ' The combo text is used as Timer.Interval in milliseconds; non-numeric text makes
            ' Convert.ToInt32 throw.
            Dim interval As Int32 = Convert.ToInt32(cbInterval.Text.Trim)
            timer1.Interval = interval
            timer1.Enabled = True
        End If

    End Sub

    ' ------------------------------------------------------------------------------
    '   イベントレポート連続送信中
    ' ------------------------------------------------------------------------------
    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick
        ' Skips the tick while a previous S6F11 has not finished or after continuous sending has
        ' stopped.
        If s6f11_end_flag <> 1 Then Exit Sub    ' lock
        If s6f11_loop_flag <> 1 Then Exit Sub   ' lock
        ' Closes the gate; the callback or worker thread reopens it.
        s6f11_end_flag = 0            ' lock

        ' ceid自動送り
        If cbId.SelectedIndex >= id_count - 1 Then
            ' At the last CEID the selection wraps to 0 even in fixed mode. Example: id_count 3
            ' and index 2 gives 0; otherwise it advances only when cbFixed index is 0.
            cbId.SelectedIndex = 0
        Else
            If cbFixed.SelectedIndex = 0 Then cbId.SelectedIndex = cbId.SelectedIndex + 1
        End If
        ' 回数チェック
        Dim limit As Int32 = Convert.ToInt32(txtLimit.Text.Trim)
        ' A limit of 0 means unlimited; when the successful count equals the limit, the toggle
        ' handler stops the timer. The gate stays closed, and the next start reopens it.
        If limit > 0 Then
            If limit = s6f11_count Then
                btnContS6F11_Click(sender, e)
                Exit Sub
            End If
        End If

        ' イベントレポート送信
        Dim ceid As UInteger = id_list(cbId.SelectedIndex)
        ' Reuses the manual send handler, so it follows the same send-mode choice and sends
        ' whatever cbId now selects.
        btnNEvent_Click(sender, e)

    End Sub

    ' ------------------------------------------------------------
    ' DshMsgConnect内部処理用メッセージ処理
    ' ------------------------------------------------------------
    <System.Security.Permissions.PermissionSetAttribute( _
            System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Handles the custom messages listed here; every message, handled or not, is still passed
        ' to the base WndProc.
        Select Case m.Msg
            '  オリジナルのメッセージを追加
            Case wm_msg.WM_bump_ceid_index        ' select next ceid
                ' Advances to the next CEID and publishes its id and name in next_ceid and
                ' next_ce_name.
                Call bump_ceid_index()
                next_ceid = id_list(Me.cbId.SelectedIndex)
                next_ce_name = name_list(Me.cbId.SelectedIndex)
            Case wm_msg.WM_s6f11_count          ' s6f11情報 dataGridView更新  
                txtS6F11Count.Text = s6f11_count.ToString()
            ' Message 3019 clears the f_dgv reference and re-enables the button, so a new formDgv
            ' can be opened.
            Case 3019        ' formDgv 終了
                btnShowDgv.Enabled = True
                f_dgv = Nothing
        End Select
        MyBase.WndProc(m)
    End Sub
#Region "SubRoutine"
    ''' <summary>
    ''' Circular advance: from the last index, or from -1 when the list is empty, it goes back to 0.
    ''' </summary>
    Public Sub bump_ceid_index()
        If Me.cbId.SelectedIndex < (id_count - 1) Then
            Me.cbId.SelectedIndex = Me.cbId.SelectedIndex + 1
        Else
            Me.cbId.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' One formDgv at a time: the button stays disabled until message 3019 arrives.
    ''' </summary>
    Private Sub btnShowDgv_Click(sender As Object, e As EventArgs) Handles btnShowDgv.Click

        f_dgv = New formDgv
        f_dgv.f_caller = Me
        f_dgv.set_XDGV(4)
        btnShowDgv.Enabled = False
        f_dgv.Show()
    End Sub

    Private Sub post_closing()
        ' Closing this form only sets close_flag on an open formDgv.
        If f_dgv IsNot Nothing Then f_dgv.close_flag = 1    ' formDgv終了フラグ設定
    End Sub
#End Region
End Class
