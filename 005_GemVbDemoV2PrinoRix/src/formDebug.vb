' Collects trace text from the debug layer and manages the debug and trace options. Trace messages
' arrive as WM_trace_log window messages whose WParam points to ANSI text. WndProc timestamps each
' one and appends it to debug.log, and also to the on-screen log through OutLog when
' opt_class_logD is set. Per-class trace flags live behind PrilavelDebug and are mirrored to
' class_enable.txt. Option flags are kept in shared fields: they are read from opt.txt, pushed out
' by set_opt_data and written back by save_opt_data. Load registers the window and opens the log
' before loading and applying flags and options, and only then fills the class list.
Imports System.Runtime.InteropServices
Imports ObdeLia
Imports DshDgvLib

Public Class formDebug
    Private fm As formMain
    ''' <summary>
    ''' Shared list holding every line passed to OutLog. When txtLog is trimmed, it is rebuilt from
    ''' this list.
    ''' </summary>
    Public Shared LogList As New ListBox
    Private Shared log_count As Integer = 0
    Private Shared opt_mem_leak_ck_flag As Boolean
    ''' <summary>
    ''' Bit mask for the engine send/receive logs: 2 is the send queue and 1 is the receive queue,
    ''' so 3 means both. Other bits survive input_opt_data untouched.
    ''' </summary>
    Private Shared opt_eng_send_recv_log As Integer
    Private Shared opt_dshdr2_socket_log As Boolean
    Private Shared opt_class_logA As Boolean
    Private Shared opt_master_trace_log As Boolean
    Private Shared opt_class_logD As Boolean
    ''' <summary>
    ''' Set to 0 or 1 from ckCommonLogMode, then passed to DshEngine.set_common_log_mode.
    ''' </summary>
    Private Shared opt_common_log_mode As Integer
    ''' <summary>
    ''' While False, FormClosing cancels the close and the form only hides, so strm stays open for
    ''' WndProc. The form truly closes only when another part sets this to True.
    ''' </summary>
    Public Shared close_enable As Boolean = False
    ''' <summary>
    ''' Column width that class names are padded to in the count listings. Counts are padded to
    ''' DIGIT_N-wide fields, written as the literal 7.
    ''' </summary>
    Private Const CLM_N As Integer = 22
    Private Const DIGIT_N As Integer = 7
    ''' <summary>
    ''' Writer for debug.log that stays open while the form lives. WndProc writes through it,
    ''' btnResetFile replaces it, and the final close shuts it.
    ''' </summary>
    Private strm As System.IO.StreamWriter
    Private Const log_file As String = "debug.log"
    Private Const opt_file As String = "opt.txt"
    ''' <summary>
    ''' Stays 0 until Load has measured the margins, so earlier Resize events leave txtLog alone.
    ''' </summary>
    Private tagx As Integer = 0
    ''' <summary>
    ''' Height and width margins between the form and txtLog, measured once in Load.
    ''' </summary>
    Private d_mh As Integer
    Private d_mw As Integer
    ''' <summary>
    ''' Once LogList holds more than 3000 lines, OutLog drops the oldest 500. For example, 3001
    ''' lines become 2501.
    ''' </summary>
    Private Const MAX_LOG_LINE As Integer = 3000
    Private Const LOG_MARGINE As Integer = 500
    Private Const ena_file As String = "class_enable.txt"
    ''' <summary>
    ''' Shared reader and writer used by the save/load methods. Each call opens and closes its own
    ''' file.
    ''' </summary>
    Private Shared strmOptW As System.IO.StreamWriter
    Private Shared strmOptR As System.IO.StreamReader
    ''' <summary>
    ''' Lock taken by OutLog and LogClear around edits to txtLog and LogList.
    ''' </summary>
    Private Shared syncObject As New Object()

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub formDebug_Load(sender As Object, e As EventArgs) Handles Me.Load
        fm = formid.fm

        Me.Top = 0
        ' Places the window at the top of the screen, just to the right of the main form.
        Me.Left = fm.Left + fm.Width

        ' Registers this window and its message ID so PrilavelDebug can post trace text here. This
        ' is done before init_PrilavelDebug runs.
        PrilavelDebug.set_trace_form_handle(Me.Handle)
        PrilavelDebug.set_trace_WM(wm_msg.WM_trace_log)

        ' Creates debug.log if it is missing; otherwise new text is appended to it.
        If Not System.IO.File.Exists(log_file) Then
            strm = New System.IO.StreamWriter(log_file)
        Else
            strm = New System.IO.StreamWriter(log_file, True)
        End If

        PrilavelDebug.init_PrilavelDebug()

        ' Restores the per-class trace flags; if class_enable.txt is missing, the current flags
        ' are left as they are.
        load_enable_flag()

        ' ｵﾌﾟｼｮﾝﾃﾞｰﾀの呼び出し
        load_opt_data()

        ' ｵﾌﾟｼｮﾝﾃﾞｰﾀの設定
        set_opt_data()

        ' formDebug 上に配置された cbDbgX に各クラス名を設定する
        cbDbgX.Items.Clear()
        ' The range 0 to 187 matches the loops in save_enable_flag and load_enable_flag. The
        ' button handlers loop over Items.Count, so they cover the same indices.
        For i = 0 To 187
            cbDbgX.Items.Add(PrilavelDebug.get_class_name(i))
        Next

        ' セル選択項目の初期設定
        cbDbgX.SelectedIndex = 0
        ' Index 1 means enable; btnSet treats index 0 as disable.
        cbEnable.SelectedIndex = 1

        ' formDebug サイズの記憶
        d_mh = Me.Height - txtLog.Height
        d_mw = Me.Width - txtLog.Width
        tagx = 1
    End Sub

    '---------------------------------------------------------------
    ' formDebug　終了処理
    '             X が押された時
    '---------------------------------------------------------------
    Private Sub formDebug_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Re-enables the main form's debug button.
        formid.fm.btnDebug.Enabled = True
        ' Flags and options are saved on every close attempt, including ones that are then
        ' cancelled.
        save_enable_flag()

        Me.Visible = False
        save_opt_data()
        If Not formid.fm.btnStart.Enabled Then
        End If

        ' The form is hidden first, so a cancelled close still looks like a close to the user.
        If Not close_enable Then
            e.Cancel = True
            Return
        End If

        strm.Close()
    End Sub
 
    '---------------------------------------------------------------
    ' アクション
    '---------------------------------------------------------------
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' One handler serves OK and each listed checkbox. Any of these clicks reads the checkboxes
    ''' into the fields, applies them, saves opt.txt (which also redisplays them) and beeps.
    ''' ckCommonLogMode is not in the list, so its state is picked up on the next click of one of
    ''' these.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) _
            Handles btnOK.Click, ckClassLogN.Click, _
            ckClassLog.Click, ckClassLogD.Click, _
            ckDshdr2Socket.Click, ckGemLibSendQ.Click, _
            ckGemLibRecvQ.Click, ckEngineMemLeakCheck.Click
        input_opt_data()
        set_opt_data()
        save_opt_data()
        DshLib.BeepAccept()
    End Sub
    Private Sub btnErase_Click(sender As Object, e As EventArgs) Handles btnErase.Click
        LogClear()
    End Sub

    Private Sub btnSet_Click(sender As Object, e As EventArgs) Handles btnSet.Click

        ' cbEnable における設定 Enable? Disable?の判断
        Dim enable_flag As Boolean = True
        ' Index 0 of cbEnable means disable; any other index means enable.
        If cbEnable.SelectedIndex = 0 Then
            enable_flag = False
        End If

        ' cbEnable の値を見て指定されたクラスのトレースをセットする。
        PrilavelDebug.set_trace_flag(cbDbgX.SelectedIndex, enable_flag)

        OutLog(" set class " + cbDbgX.Text + " " + cbEnable.Text)

        disp_class_debug(cbDbgX.SelectedIndex)
        ' The file is rewritten so the change survives a restart.
        save_enable_flag()
    End Sub
    Private Sub btnClearAllCount_Click(sender As Object, e As EventArgs) Handles btnClearAllCount.Click

        OutLog("<全new/dis/finｶｳﾝﾄのﾘｾｯﾄ>")
        ' Resets the new/dispose/finalize counts for every listed class index.
        For i = 0 To cbDbgX.Items.Count - 1
            PrilavelDebug.reset_trace_count(i)
        Next
    End Sub
    Private Sub btnEnableAll_Click(sender As Object, e As EventArgs) Handles btnEnableAll.Click

        ' 全てのクラスのトレースを有効にする。
        For i = 0 To cbDbgX.Items.Count - 1
            PrilavelDebug.set_trace_flag(i, True)
        Next
        OutLog("all class trace enabled")
        OutLog("")
        save_enable_flag()
    End Sub
    Private Sub btnDisableAll_Click(sender As Object, e As EventArgs) Handles btnDisableAll.Click

        ' 全てのクラスのトレースを無効にする
        For i = 0 To cbDbgX.Items.Count - 1
            PrilavelDebug.set_trace_flag(i, False)
        Next
        OutLog("all class trace disabled")
        OutLog("")
        save_enable_flag()
    End Sub
    Private Sub btnCount_Click(sender As Object, e As EventArgs) Handles btnCount.Click
        Dim n As Integer = 0
        Dim d As Integer = 0
        Dim f As Integer = 0
        Dim j As Integer
        Dim name_str As String
        Dim jx As Integer = cbDbgX.SelectedIndex ' 選択されたクラスの番号

        ' A negative return means no counts for this index. Otherwise n, d and f are read back as
        ' the new, dispose and finalize counts.
        j = PrilavelDebug.get_trace_count(jx, n, d, f) '個別クラスカウント
        If j < 0 Then
            OutLog("not available")
            Return
        End If

        name_str = cbDbgX.Items(jx).ToString
        ' Pads names to 22 columns and counts to 7, so listings line up, e.g. " ClassName
        ' new=     12  dis=     12  (fin=      0)".
        name_str = name_str.PadRight(CLM_N, " "c)
        OutLog("<個別表示>")
        OutLog(" " + name_str + " new=" + n.ToString.PadLeft(7) + _
               "  dis=" + d.ToString.PadLeft(7) + _
               "  (fin=" + f.ToString.PadLeft(7) + ")")
    End Sub
    Private Sub btnAllCount_Click(sender As Object, e As EventArgs) Handles btnAllCount.Click
        Dim n As Integer = 0
        Dim d As Integer = 0
        Dim f As Integer = 0
        Dim j As Integer
        Dim name_str As String

        OutLog("<全ｸﾗｽnew/dis/fin実績ｶｳﾝﾄ表示>")

        For i = 0 To cbDbgX.Items.Count - 1

            ' (i) クラスに対する現在の加算メモリ(new/dispose カウント)を取得する
            j = PrilavelDebug.get_trace_count(i, n, d, f)
            ' Indices with no counts are skipped without output.
            If j < 0 Then

            Else
                ' ｸﾗｽ名
                name_str = cbDbgX.Items(i).ToString
                name_str = name_str.PadRight(CLM_N, " "c)
                OutLog(" " + name_str + " new=" + n.ToString.PadLeft(7) + _
                       "  dis=" + d.ToString.PadLeft(7) + _
                       "  (fin=" + f.ToString.PadLeft(7) + ")")
            End If
        Next
    End Sub
    Private Sub btnUse_Click(sender As Object, e As EventArgs) Handles btnUse.Click

        OutLog("<new/dis/fin実績ｸﾗｽ表示>")

        Dim n As Integer = 0
        Dim d As Integer = 0
        Dim f As Integer = 0
        Dim cnt As Integer
        Dim j As Integer
        Dim name_str As String

        cnt = 0
        For i = 0 To cbDbgX.Items.Count - 1

            ' (i) クラスに対する現在の加算メモリ(new/dispose カウント)を取得する
            j = PrilavelDebug.get_trace_count(i, n, d, f)
            If j < 0 Then

            ElseIf (n = 0 AndAlso d = 0 AndAlso f = 0) Then
                Continue For
            Else
                
                cnt = cnt + 1

                ' ｸﾗｽ名
                name_str = cbDbgX.Items(i).ToString
                name_str = name_str.PadRight(CLM_N, " "c)
                OutLog(" " + name_str + " new=" + n.ToString.PadLeft(7) + _
                       "  dis=" + d.ToString.PadLeft(7) + _
                       "  (fin=" + f.ToString.PadLeft(7) + ")")
            End If
        Next
        ' Prints "none" when nothing was listed, otherwise the number of classes listed.
        If (cnt = 0) Then
            OutLog("    none")
        Else
            OutLog("    total " + cnt.ToString)
        End If
    End Sub

    Private Sub btnNEQ_Click(sender As Object, e As EventArgs) Handles btnNEQ.Click

        OutLog("<new/disｶｳﾝﾄ不一致表示>")

        Dim n As Integer = 0
        Dim d As Integer = 0
        Dim f As Integer = 0
        Dim cnt As Integer
        Dim j As Integer
        Dim name_str As String

        cnt = 0
        For i = 0 To cbDbgX.Items.Count - 1

            ' (i) クラスに対する現在の加算メモリ(new/dispose カウント)を取得する
            j = PrilavelDebug.get_trace_count(i, n, d, f)
            If j < 0 Then

            ElseIf n = d Then
                Continue For
            Else

                cnt = cnt + 1

                ' ｸﾗｽ名
                name_str = cbDbgX.Items(i).ToString
                name_str = name_str.PadRight(CLM_N, " "c)
                OutLog(" " + name_str + " new=" + n.ToString.PadLeft(7) + _
                       "  dis=" + d.ToString.PadLeft(7) + _
                       "  (fin=" + f.ToString.PadLeft(7) + ")")
            End If
        Next
        If cnt = 0 Then
            OutLog("    none")
        Else
            OutLog("    total " + cnt.ToString)
        End If
    End Sub
    Private Sub btnResetFile_Click(sender As Object, e As EventArgs) Handles btnResetFile.Click
        ' If the user declines, the log file and stream are left untouched.
        If Not dlg_id.DlgConfirm("ﾃﾞﾊﾞｯｸﾞﾛｸﾞﾌｧｲﾙのﾘｾｯﾄ確認", "リセットしてもよろしいですか ?") Then
            Return
        End If

        ' The writer is closed before the file is deleted; the new writer then starts an empty
        ' debug.log.
        strm.Close()
        System.IO.File.Delete(log_file)
        strm = New System.IO.StreamWriter(log_file)
    End Sub

    ''' <summary>
    ''' Assigns and returns the same value, so a loop can read a line and test it for Nothing in one
    ''' expression.
    ''' </summary>
    Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
        target = value
        Return value
    End Function

    '---------------------------------------------------------------
    ' 各種 option 設定
    '---------------------------------------------------------------
    Public Shared Sub set_option_data()
        ' Shared counterpart of set_opt_data. It applies the same send/receive, socket and
        ' class-log settings and sets DshLog.dbg_N from opt_class_logD. It does not touch the
        ' common-log mode or the memory-leak flag.
        DshEngine.set_engine_debug_mode(opt_eng_send_recv_log)
        HSMS.D_SetDebugMode(Convert.ToInt32(opt_dshdr2_socket_log))
        PrilavelDebug.enable_log(opt_class_logA)
        PrilavelDebug.enable_trace_log(opt_master_trace_log)
        DshLog.dbg_N = Convert.ToInt32(opt_class_logD)
    End Sub

    '---------------------------------------------------------------
    ' option data の画面反映
    '---------------------------------------------------------------
    Private Sub get_opt_data()
    End Sub
    Private Sub set_opt_data()
        Dim x As Integer

        ' The memory-leak flag is passed on as 0 or 1, and only while fm.btnStart is disabled.
        If (Not fm.btnStart.Enabled) Then
            x = 0
            If (opt_mem_leak_ck_flag) Then
                x = 1
            End If
            DshLib.SetMemLeakCkFlag(x)
        End If

        ' common.log収集モードの設定
        Call DshEngine.set_common_log_mode(opt_common_log_mode, 6)

        ' 送受信系ログの記録モードの設定
        DshEngine.set_engine_debug_mode(opt_eng_send_recv_log)

        ' Dshdr2.Socket put/get packet ログの記録モードの設定
        HSMS.D_SetDebugMode(Convert.ToInt32(opt_dshdr2_socket_log))

        ' ドライバーのクラスログの記録
        PrilavelDebug.enable_log(opt_class_logA)

        ' 各クラスのトレース記録の書き込み許可をセット
        PrilavelDebug.enable_trace_log(opt_master_trace_log)
    End Sub

    Private Sub disp_opt_data()
        ' Mirrors the fields onto the checkboxes. Bit 2 of the send/receive mask drives
        ' ckGemLibSendQ and bit 1 drives ckGemLibRecvQ, so a value of 3 checks both.
        ckClassLog.Checked = False
        If opt_class_logA Then ckClassLog.Checked = True

        ckClassLogN.Checked = False
        If opt_master_trace_log Then ckClassLogN.Checked = True

        ckClassLogD.Checked = False
        If opt_class_logD Then ckClassLogD.Checked = True

        ckDshdr2Socket.Checked = False
        If opt_dshdr2_socket_log Then ckDshdr2Socket.Checked = True

        ckGemLibSendQ.Checked = False
        If Not (opt_eng_send_recv_log And 2) = 0 Then
            ckGemLibSendQ.Checked = True
        End If

        ckGemLibRecvQ.Checked = False
        If Not (opt_eng_send_recv_log And 1) = 0 Then
            ckGemLibRecvQ.Checked = True
        End If

        ckCommonLogMode.Checked = False
        If opt_common_log_mode = 1 Then ckCommonLogMode.Checked = True

        ckEngineMemLeakCheck.Checked = False
        If opt_mem_leak_ck_flag Then ckEngineMemLeakCheck.Checked = True
    End Sub

    '---------------------------------------------------------------
    ' option data の取り出し
    '---------------------------------------------------------------
    Private Sub input_opt_data()
        opt_class_logA = False
        If ckClassLog.Checked Then opt_class_logA = True

        opt_master_trace_log = False
        If ckClassLogN.Checked Then opt_master_trace_log = True

        opt_class_logD = False
        If ckClassLogD.Checked Then opt_class_logD = True

        opt_dshdr2_socket_log = False
        If ckDshdr2Socket.Checked Then opt_dshdr2_socket_log = True

        ' Each bit is cleared and then set from its checkbox, leaving other bits as they were. For
        ' example, with value 1 and send checked: 1 And Not 2 = 1, then 1 Or 2 = 3.
        opt_eng_send_recv_log = opt_eng_send_recv_log And (Not 2)
        If ckGemLibSendQ.Checked Then opt_eng_send_recv_log = _
            opt_eng_send_recv_log Or 2

        opt_eng_send_recv_log = opt_eng_send_recv_log And (Not 1)
        If ckGemLibRecvQ.Checked Then opt_eng_send_recv_log = _
            opt_eng_send_recv_log Or 1

        opt_mem_leak_ck_flag = False
        If ckEngineMemLeakCheck.Checked Then opt_mem_leak_ck_flag = True

        opt_common_log_mode = 0
        ' Only the values 0 and 1 are produced here.
        If ckCommonLogMode.Checked Then opt_common_log_mode = 1

    End Sub

    '
    ' デバッグ用出力
    '
    Private Sub OutLog(ByVal str As String)


        ' Appends to txtLog and LogList under one lock, so the two stay in step when the list is
        ' trimmed.
        SyncLock syncObject
            str = str + vbCrLf ' txtLog への書き込み


            txtLog.AppendText(str)
            log_count = log_count + 1


            LogList.Items.Add(str)
            ' Past 3000 lines, the 500 oldest entries are dropped and txtLog is refilled from what
            ' remains. The text box is hidden while it is refilled.
            If LogList.Items.Count > MAX_LOG_LINE Then
                For i As Integer = 0 To 500 - 1
                    LogList.Items.RemoveAt(0)
                Next

                ' 先頭500行を捨てる
                txtLog.Clear()
                txtLog.Visible = False

                For i As Integer = 0 To LogList.Items.Count - 1
                    txtLog.AppendText(LogList.Items(i).ToString)
                Next
                txtLog.Visible = True
            End If
        End SyncLock
    End Sub

    Private Sub LogClear()

        SyncLock syncObject
            ' Only txtLog is cleared; LogList is left as is, so a later trim in OutLog refills
            ' txtLog with the cleared lines.
            txtLog.Clear()
        End SyncLock
    End Sub
    Private Sub disp_class_debug(ByVal x As Integer)
        ' Logs the class name together with the current enable/disable choice.
        OutLog("  " + cbDbgX.Items(x).ToString + " = " + cbEnable.Items(cbEnable.SelectedIndex).ToString)
    End Sub
    '
    ' enable/disable flag の save & load
    ' 保存時は gfm からそのまま保存するのではなく、
    ' 中間ファイルを経由。
    ' dll の変数に直接歩くのではなく、関数を通すので。
    ' 日本語の取り扱いは避けておいた方が無難なためのもの。
    '
    Public Shared Sub save_enable_flag()
        ' Overwrites class_enable.txt with one pair of LF-terminated lines per index, 0 to 187:
        ' the index, then 1 if tracing is enabled or 0 if not.
        Dim n As Integer
        Dim enable_fg As Boolean

        ' option file open
        strmOptW = New System.IO.StreamWriter(ena_file)

        For i = 0 To 187
            enable_fg = PrilavelDebug.get_trace_flag(i)
            If (enable_fg) Then
                n = 1
            Else
                n = 0
            End If

            'scriptファイル への書き込み
            strmOptW.Write(i.ToString + vbLf)
            strmOptW.Write(n.ToString + vbLf)
        Next
        strmOptW.Close()
    End Sub
    ''' <summary>
    ''' Reads index/value pairs and applies each value to the index read from the file, not to the
    ''' loop counter. Reading stops at the first missing line, and non-numeric text makes
    ''' Convert.ToInt32 throw.
    ''' </summary>
    Public Shared Sub load_enable_flag()
        Dim st As String = ""
        Dim x As Integer
        Dim n As Integer
        Dim enable_fg As Boolean

        If Not System.IO.File.Exists(ena_file) Then
            Return
        End If
        strmOptR = New System.IO.StreamReader(ena_file)

        For i = 0 To 187
            st = strmOptR.ReadLine

            ' check
            If st Is Nothing Then
                Exit For
            End If
            x = Convert.ToInt32(st)

            ' read option flag value
            st = strmOptR.ReadLine
            If st Is Nothing Then
                Exit For
            End If
            n = Convert.ToInt32(st)

            ' Any nonzero value enables tracing for that class.
            If n = 0 Then
                enable_fg = False
            Else
                enable_fg = True
            End If
            PrilavelDebug.set_trace_flag(x, enable_fg)
        Next
        strmOptR.Close()
    End Sub

    '---------------------------------------------------------------
    ' オプション　保存 & 読み込み
    '---------------------------------------------------------------
    Public Sub save_opt_data()
        ' option file open
        strmOptW = New System.IO.StreamWriter(opt_file)

        ' Writes each option as a name line followed by a value line. Booleans are written as
        ' "True" or "False" and read back through get_bool_v.
        strmOptW.Write("opt_eng_send_recv_log" + vbLf)
        strmOptW.Write(opt_eng_send_recv_log.ToString() + vbLf)

        strmOptW.Write("opt_dshdr2_socket_log" + vbLf)
        strmOptW.Write(opt_dshdr2_socket_log.ToString() + vbLf)

        strmOptW.Write("opt_class_logA" + vbLf)
        strmOptW.Write(opt_class_logA.ToString() + vbLf)

        strmOptW.Write("opt_master_trace_log" + vbLf)
        strmOptW.Write(opt_master_trace_log.ToString() + vbLf)

        strmOptW.Write("opt_class_logD" + vbLf)
        strmOptW.Write(opt_class_logD.ToString() + vbLf)

        strmOptW.Write("opt_mem_leak_ck_flag" + vbLf)
        strmOptW.Write(opt_mem_leak_ck_flag.ToString() + vbLf)

        strmOptW.Write("opt_common_log_mode" + vbLf)
        strmOptW.Write(opt_common_log_mode.ToString() + vbLf)

        strmOptW.Close()

        ' Refreshes the checkboxes from the fields that were just saved.
        disp_opt_data()
    End Sub
    Private Sub load_opt_data()
        Dim stx As String = ""
        Dim jx As Boolean

        ' With no opt.txt, the fields keep their defaults: False for flags and 0 for the modes.
        If Not System.IO.File.Exists(opt_file) Then
            Return
        End If
        strmOptR = New System.IO.StreamReader(opt_file)
        ' Reads name lines in any order, each followed by its value line. A missing value line
        ' stops reading, and an unknown name is logged and also stops it; values read before
        ' either stop are kept.
        Do While True
            jx = (InlineAssignHelper(stx, strmOptR.ReadLine) Is Nothing)
            If (jx) Then
                Exit Do
            End If

            If (stx = "opt_eng_send_recv_log") Then

                ' read option flag value
                jx = (InlineAssignHelper(stx, strmOptR.ReadLine) Is Nothing)
                If jx Then
                    Exit Do
                End If
                opt_eng_send_recv_log = Convert.ToInt32(stx)

            ElseIf (stx = "opt_dshdr2_socket_log") Then
                jx = (InlineAssignHelper(stx, strmOptR.ReadLine) Is Nothing)
                If (jx) Then
                    Exit Do
                End If
                opt_dshdr2_socket_log = get_bool_v(stx)

            ElseIf (stx = "opt_class_logA") Then
                jx = (InlineAssignHelper(stx, strmOptR.ReadLine) Is Nothing)
                If (jx) Then
                    Exit Do
                End If
                opt_class_logA = get_bool_v(stx)

            ElseIf (stx = "opt_master_trace_log") Then
                jx = (InlineAssignHelper(stx, strmOptR.ReadLine) Is Nothing)
                If (jx) Then
                    Exit Do
                End If
                opt_master_trace_log = get_bool_v(stx)

            ElseIf (stx = "opt_class_logD") Then
                jx = (InlineAssignHelper(stx, strmOptR.ReadLine) Is Nothing)
                If (jx) Then
                    Exit Do
                End If
                opt_class_logD = get_bool_v(stx)

            ElseIf (stx = "opt_mem_leak_ck_flag") Then
                jx = (InlineAssignHelper(stx, strmOptR.ReadLine) Is Nothing)
                If (jx) Then
                    Exit Do
                End If
                opt_mem_leak_ck_flag = get_bool_v(stx)

            ElseIf (stx = "opt_common_log_mode") Then

                jx = (InlineAssignHelper(stx, strmOptR.ReadLine) Is Nothing)
                If (jx) Then
                    Exit Do
                End If

                ' Non-numeric text here makes Convert.ToInt32 throw.
                opt_common_log_mode = Convert.ToInt32(stx)

            Else
                OutLog("!! opt.txt file error")
                Exit Do
            End If
        Loop

        strmOptR.Close()

        disp_opt_data()
    End Sub
    ''' <summary>
    ''' Writes every option and a readable label to the log. Send/receive values 0 through 3 each
    ''' get a label, for example 3 as both receive and send.
    ''' </summary>
    Private Sub log_opt_data()
        OutLog("----- Debug Option ------------------")

        OutLog("  opt_eng_send_recv_log = " + opt_eng_send_recv_log.ToString())
        If (opt_eng_send_recv_log = 0) Then
            OutLog("                          Normal")
        ElseIf opt_eng_send_recv_log = 1 Then
            OutLog("                          DSH_DEBUG_RECV")
        End If

        If opt_eng_send_recv_log = 2 Then
            OutLog("                          DSH_DEBUG_SED")

        ElseIf opt_eng_send_recv_log = 3 Then
            OutLog("                          DSH_DEBUG_RECV+DSH_DEBUG_SEND")
        End If

        OutLog("  opt_dshdr2_socket_log = " + opt_dshdr2_socket_log.ToString())
        If opt_dshdr2_socket_log Then
            OutLog("                          socket in/out data log")
        End If


        OutLog("  opt_class_logA        = " + opt_class_logA.ToString())
        If (opt_class_logA) Then
            OutLog("                          EngClass log")
        End If
        OutLog("  opt_master_trace_log  = " + opt_master_trace_log.ToString())
        If (opt_master_trace_log) Then
            OutLog("                          Class new/free log file")
        End If

        OutLog("  opt_class_logD        = " + opt_class_logD.ToString())
        If (opt_class_logD) Then
            OutLog("                          Class new/free log disp")
        End If

        OutLog("  opt_common_log_mode   = " + opt_common_log_mode.ToString())
        If (opt_common_log_mode = 0) Then
            OutLog("                          Common.log normal mode")
        ElseIf (opt_common_log_mode = 1) Then
            OutLog("                          Common.log daily mode")
        End If


        OutLog("  opt_mem_leak_ck_flag  = " + opt_mem_leak_ck_flag.ToString())
        If (opt_mem_leak_ck_flag) Then
            OutLog("                          DSHEng4.dll mem-leak ck ON")
        End If

        OutLog("")
    End Sub

    ''' <summary>
    ''' Only the exact text "False" gives False; any other text, such as "false" or "0", gives True.
    ''' </summary>
    Private Function get_bool_v(ByVal str As String) As Boolean
        If (str = "False") Then
            Return False
        End If
        Return True
    End Function

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Const MAX_DBG_STR As Integer = 200
        Select Case m.Msg
            ' WParam points to null-terminated ANSI text, which PtrToStringAnsi copies into a
            ' managed string. The timestamp looks like "13:05:07.042 ".
            Case wm_msg.WM_trace_log
                ' Use the message parameters
                Dim p As IntPtr = m.WParam
                Dim dt As DateTime = DateTime.Now
                Dim ut As String = dt.ToString("HH:mm:ss.fff") + " "
                Dim str As String
                str = Marshal.PtrToStringAnsi(p)

                ' Trace text appears on screen only when opt_class_logD is set; it always goes to
                ' debug.log.
                If opt_class_logD Then
                    OutLog(ut + str)
                End If

                ' A message that is only a line break is written without a timestamp, so it just
                ' ends the current line in the file.
                If str = vbCrLf OrElse str = vbLf Then
                    ut = ""
                End If
                strm.Write(ut + str)

                ' Flushed on each message so debug.log is current even if the process stops
                ' abruptly.
                strm.Flush()
            Case Else
                ' Let the form process the message.
        End Select
        ' Every message, trace messages included, is still passed to the base window procedure.
        MyBase.WndProc(m)
    End Sub

    Private Sub formDebug_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Ignores Resize events that arrive before Load has set the margins.
        If tagx = 0 Then
            Return
        End If

        ' Keeps the margins fixed. For example, a form height of 600 with d_mh = 120 gives txtLog
        ' a height of 480.
        txtLog.Height = Me.Height - d_mh
        txtLog.Width = Me.Width - d_mw
    End Sub

End Class
