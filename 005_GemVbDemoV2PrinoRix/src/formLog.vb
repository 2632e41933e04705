' Shows and records log messages that arrive as a custom window message. Each message's text is
' read from a pointer in WParam. While logging is switched on, the text is shown in a text box and
' kept in a shared list. Every message is also written to a log file with a timestamp. The form's
' Tag works as a state flag: Load sets it to &H1, the form refuses to close until another caller
' sets it to &H2, and closing then releases the file writer and sets it back to &H0.
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

Public Class formLog
    ''FormMainから参照可
    Public Shared LogList As New ListBox
    Private Shared log_count As Integer = 0
    Public fm As formMain
    ''サイズ調整
    Private org_h, org_w As Integer
    Private ofs_T, ofs_L As Integer
    Private td_H As Integer
    Private bd_H As Integer
    Private td_W As Integer
    Private strm As StreamWriter
    ''ログ用定数
    Private Const MAX_LOG_LINE As Integer = 3000
    Private Const LOG_MARGINE As Integer = 500
    Private syncObject As New Object
    Private log_file As String = "GemClassDemo.log"
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub
    ''ロード（初期化）
    Private Sub formLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Left = 0 : Me.Top = 0
        Me.org_h = Me.Height : Me.org_w = Me.Width
        Me.ofs_T = Me.txtLog.Location.Y : Me.ofs_L = Me.txtLog.Location.X
        ' Stores the gaps between the form and its controls so Resize can keep them fixed; a
        ' 400-high form with a 300-high text box gives td_H 100, so resizing the form to 500 makes
        ' the box 400.
        Me.td_H = Me.Height - Me.txtLog.Height : Me.td_W = Me.Width - Me.txtLog.Width
        Me.bd_H = Me.Height - Me.btnErase.Top
        ''
        Me.txtLog.Clear()
        ' Index 1 means logging is on, because WndProc only displays and lists messages when
        ' SelectedIndex is 1.
        cbLogOnOff.SelectedIndex = 1
        ' Opens the file relative to the current directory and overwrites any earlier contents.
        strm = New StreamWriter(log_file)
              
        ''
        Me.Tag = &H1      ''&H1:ロード完了　&H2:Close要求
    End Sub
    ''クローズ
    Private Sub formLog_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The close is cancelled unless Tag is &H2, so the window stays open when the user tries
        ' to close it.
        If Me.Tag <> &H2 Then
            e.Cancel = True
        Else
            Me.strm.Close()
            Me.Tag = &H0
        End If
    End Sub
    ''サイズ変更
    Private Sub formLog_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.Tag = &H0 Then
            ''※ロード完了していない場合は何もしない
            Exit Sub
        End If
        Dim dH As Integer = Me.Height - Me.org_h
        Dim dW As Integer = Me.Width - Me.org_w
        Me.txtLog.Height = Me.Height - Me.td_H
        Me.txtLog.Width = Me.Width - Me.td_W

        Me.btnErase.Top = Me.Height - Me.bd_H
        Me.label6.Top = Me.Height - Me.bd_H + 3
        Me.cbLogOnOff.Top = Me.Height - Me.bd_H
        Me.labCount.Top = Me.Height - Me.bd_H + 3
    End Sub
    ''ＷＮＤプロシージャを追加
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        Dim exitFlag As Integer = 0
        Dim msgStr As String
        Dim addrStr As IntPtr
        If m.Msg = wm_msg.WM_log Then
            ''メッセージ送信
            If exitFlag = 1 Then
                GoTo EXIT_MSG
            End If
            ''
            Dim i As Integer
            Dim tmpStr As String = ""
            addrStr = CType(m.WParam, IntPtr)
            ' WParam must point to a null-terminated ANSI string that stays valid while the
            ' message is being handled.
            msgStr = Runtime.InteropServices.Marshal.PtrToStringAnsi(addrStr)
            If Me.cbLogOnOff.SelectedIndex = 1 Then
                ''
                Me.txtLog.AppendText(msgStr)
                ''
                formLog.log_count += 1
                LogList.Items.Add(msgStr)
                ' Receiving the 3001st line removes 500 lines, which leaves 2501 lines to
                ' redisplay.
                If formLog.LogList.Items.Count > MAX_LOG_LINE Then
                    For i = 0 To 499
                        LogList.Items.RemoveAt(0)
                    Next
                    ''Log On時
                    ''
                    Me.txtLog.Clear()
                    ' Hides the text box while it is refilled, so it is not redrawn after each
                    ' appended line.
                    Me.txtLog.Visible = False
                    For i = 0 To formLog.LogList.Items.Count - 1
                        Me.txtLog.AppendText(formLog.LogList.Items(i).ToString())
                    Next
                    Me.txtLog.Visible = True
                End If
            End If
            ' Bare line breaks are written without a timestamp, so they end the previous entry
            ' instead of starting a new stamped one.
            If msgStr <> vbLf AndAlso msgStr <> vbCrLf Then
                Dim dt As DateTime = DateTime.Now
                tmpStr = dt.ToString("yyyy/MM/dd HH:mm:ss.fff") + " "
            End If
            ' Runs whatever the on/off setting is, so the file gets every message even when the
            ' display does not.
            Me.strm.Write(tmpStr + msgStr)
            ''
            Me.strm.Flush()
            ''
            Me.labCount.Text = formLog.log_count.ToString()
        End If
EXIT_MSG:
        ' Every message, WM_log included, is still passed on to the base handler.
        MyBase.WndProc(m)
    End Sub
    ''
    ''LogListの消去と表示を一緒に消去
    Private Sub btnErase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnErase.Click
        Me.txtLog.Clear()
        ' log_count is not reset here, so the label keeps showing the total number of lines
        ' received.
        formLog.LogList.Items.Clear()
    End Sub
    ''
    ''ログファイルのリセット
    Private Sub btnResetFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetFile.Click
        If dlg_id.DlgConfirm("ﾛｸﾞﾌｧｲﾙのﾘｾｯﾄ確認", "リセットしてもよろしいですか ?") Then
            ' The open writer holds the file, so it is closed before the file is deleted and then
            ' recreated empty.
            Me.strm.Close()
            File.Delete(Me.log_file)
            strm = New StreamWriter(log_file)
        End If
    End Sub
End Class
