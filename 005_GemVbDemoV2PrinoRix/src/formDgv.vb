' A grid window that hands its DataGridView to one of seven helper classes, chosen by x_dgv, to
' fill and refresh it, optionally on a timer. The timer's on/off state and interval in seconds are
' read from a per-view text file in formMain's BASE_DIR when the form loads, and written back when
' it closes. Closing also sends message 3019 to the calling form unless close_flag is set. The
' grid can be exported to an HTML file and shown.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.IO

Imports DshDgvLib

Public Class formDgv
    Private fm As formMain

    ''' <summary>
    ''' Allowed values of x_dgv; each one also indexes TIMER_FILE_TAB and html_name, so the three
    ''' lists must stay in the same order.
    ''' </summary>
    Public Const XDGV_EC As Integer = 0
    Public Const XDGV_SV As Integer = 1
    Public Const XDGV_DV As Integer = 2
    Public Const XDGV_V As Integer = 3
    Public Const XDGV_CE As Integer = 4
    Public Const XDGV_RP As Integer = 5
    Public Const XDGV_AL As Integer = 6

    Public Shared CLM_HEADER_BACK_COLOR As Color = Color.FromArgb(0, 255, 0)
    Public Shared CLM_HEADER_FORE_COLOR As Color = Color.FromArgb(0, 0, 0)
    Public Shared CLM0_BACK_COLOR As Color = Color.FromArgb(235, 235, 235)

    Private Shared TIMER_FILE_TAB() As String = _
        New String() {"timer_ec", "timer_sv", "timer_dv", "timer_v", _
                      "timer_ce", "timer_rp", "timer_al"}

    ''' <summary>
    ''' Refresh period in seconds, kept apart from timer1.Interval, which is in milliseconds; this
    ''' is the value saved to the timer file.
    ''' </summary>
    Private time_interval As Integer = 3
    ''' <summary>
    ''' Passed to every helper class and used as the target of message 3019 on close, so it must be
    ''' set before the form is shown.
    ''' </summary>
    Public f_caller As Form = Nothing
    Public close_flag As Integer = 0
    ''' <summary>
    ''' Read in formDgv_Load, so set_XDGV must be called before the form is shown; values outside
    ''' 0..6 make the array lookups in Load fail.
    ''' </summary>
    Public x_dgv As Integer = 0
    ''' <summary>
    ''' Only the field matching x_dgv is ever created; the others stay Nothing.
    ''' </summary>
    Private class_dgv_ec As class_dgv_v = Nothing
    Private class_dgv_sv As class_dgv_v = Nothing
    Private class_dgv_dv As class_dgv_v = Nothing
    Private class_dgv_v As class_dgv_v = Nothing
    Private class_dgv_ce As class_dgv_CE = Nothing
    Private class_dgv_rp As class_dgv_Report = Nothing
    Private class_dgv_al As class_dgv_Alarm = Nothing
    Private html_name() As String = New String() {"EC", "SV", "DVVAL", "V", "CE", "Report", "Alarm"}

    Public Sub new()
        MyBase.New
        InitializeComponent
    End Sub
    Public Sub set_XDGV(ByVal x As Integer)
        x_dgv = x
    End Sub
    Public Function get_dgv_control() As DataGridView
        Return dgv
    End Function
    ''' <summary>
    ''' The order of steps matters: fm must be set before restore_refresh_timer reads fm.BASE_DIR,
    ''' and the grid is filled before the timer may fire.
    ''' </summary>
    Private Sub formDgv_Load(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles MyBase.Load
        fm = formMain.fm

        Me.Top = 20
        Me.Left = 40
        ' アイコン表示
        Me.Icon = fm.Icon

        set_timer_menu_onoff(False)
        restore_refresh_timer()

        create_dgv_class()

        ' The interval is reset to 3000 ms here, after the restore, while time_interval keeps the
        ' restored value; afterwards the timer is enabled again only when the restored state left
        ' the On menu disabled, i.e. the timer was on.
        timer1.Interval = 3000
        timer1.Enabled = False
        If menuTimerOn.Enabled = False Then
            timer1.Enabled = True
        End If
    End Sub
    Private Sub formDgv_FormClosing(ByVal sender As System.Object, _
                ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' A nonzero close_flag skips the notice to the caller.
        If close_flag = 0 Then
            WinAPI.SendMessage(f_caller.Handle, 3019, _
                                     0, 0)
        End If
        save_refresh_timer()

    End Sub

    Private Sub menuExit_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles menuExit.Click

        Me.Close()

    End Sub

    Private Sub mrenuRefresh_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles mrenuRefresh.Click
        refresh_dgv()
    End Sub
    Private Sub create_dgv_class()

        Select Case x_dgv
            Case XDGV_EC
                class_dgv_ec = New class_dgv_v(f_caller, Me, dgv, x_dgv)
                class_dgv_ec.show_data()
            Case XDGV_SV
                class_dgv_sv = New class_dgv_v(f_caller, Me, dgv, x_dgv)
                class_dgv_sv.show_data()
            Case XDGV_DV
                class_dgv_dv = New class_dgv_v(f_caller, Me, dgv, x_dgv)
                class_dgv_dv.show_data()
            Case XDGV_V
                class_dgv_v = New class_dgv_v(f_caller, Me, dgv, x_dgv)
                class_dgv_v.show_data()
            Case XDGV_CE
                class_dgv_ce = New class_dgv_CE(f_caller, Me, dgv, x_dgv)
                class_dgv_ce.show_data()
            Case XDGV_RP
                class_dgv_rp = New class_dgv_Report(f_caller, Me, dgv, x_dgv)
                class_dgv_rp.show_data()
            Case XDGV_AL
                class_dgv_al = New class_dgv_Alarm(f_caller, Me, dgv, x_dgv)
                class_dgv_al.show_data()
        End Select

    End Sub
    ''' <summary>
    ''' Calls refresh on the same field create_dgv_class filled, so x_dgv must not change after
    ''' Load, or the call hits a field that is still Nothing.
    ''' </summary>
    Private Sub refresh_dgv()

        Select Case x_dgv
            Case XDGV_EC
                class_dgv_ec.refresh_dgv()
            Case XDGV_SV
                class_dgv_sv.refresh_dgv()
            Case XDGV_DV
                class_dgv_dv.refresh_dgv()
            Case XDGV_V
                class_dgv_v.refresh_dgv()
            Case XDGV_CE
                class_dgv_ce.refresh_dgv()
            Case XDGV_RP
                class_dgv_rp.refresh_dgv()
            Case XDGV_AL
                class_dgv_al.refresh_dgv()
        End Select

    End Sub


    Private Sub menuTimerInterval_Click(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) Handles menuTimerInterval.Click
        ' The dialog gets the current value and this window's handle.
        Dim ct As formTimerValue = New formTimerValue()
        ct.cur_time_value = time_interval
        ct.f_h = Me.Handle
        ct.ShowDialog()

    End Sub

    <PermissionSetAttribute(SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case m.Msg
            ' WParam carries the interval in seconds; for example, a WParam of 5 sets
            ' time_interval to 5 and timer1.Interval to 5000.
            Case 3018
                time_interval = CInt(m.WParam)
                timer1.Interval = time_interval * 1000
        End Select

        'すべてのWindowsメッセージを既定の処理に任せる
        MyBase.WndProc(m)
    End Sub

    Private Sub timer1_Tick(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles timer1.Tick

        refresh_dgv()

    End Sub

    Private Sub menuTimerOn_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles menuTimerOn.Click

        set_timer_menu_onoff(True)

    End Sub

    Private Sub menuTimerOff_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles menuTimerOff.Click

        set_timer_menu_onoff(False)

    End Sub

    Private Sub restore_refresh_timer()

        ' Open a file for reading. 
        Dim fpath As String = fm.BASE_DIR & "\" & TIMER_FILE_TAB(x_dgv) & ".txt"
        Dim sline As String
        ' With no file, the timer stays off and the interval keeps its default of 3.
        If File.Exists(fpath) Then

            Dim sr As StreamReader = New StreamReader(fpath)

            ' 1行読み込む
            sline = sr.ReadLine
            If sline Is Nothing = False Then
                ' Any first line other than exactly "ON" turns the timer off.
                If sline = "ON" Then
                    set_timer_menu_onoff(True)
                Else
                    set_timer_menu_onoff(False)
                End If
                sline = sr.ReadLine
                If sline Is Nothing = False Then
                    ' A non-numeric second line makes Convert.ToInt32 throw; for example, "7"
                    ' gives a 7000 ms interval, while "12" falls back to 3 and gives 3000 ms.
                    Dim vi As Integer = Convert.ToInt32(sline)
                    ' Values outside 1..10 fall back to 3.
                    If (vi >= 1 AndAlso vi <= 10) = False Then
                        vi = 3
                    End If
                    time_interval = vi
                    timer1.Interval = vi * 1000
                End If
            End If

            ' 正常終了でも必ずStreamReaderを閉じる
            sr.Close()

        End If

    End Sub
    Private Sub save_refresh_timer()

        ' 書き込むファイルが既に存在している場合は、上書きする
        Dim fpath As String = fm.BASE_DIR & "\" & TIMER_FILE_TAB(x_dgv) & ".txt"
        ' StreamWriter creates the file or truncates an existing one.
        Dim sw As StreamWriter = New StreamWriter(fpath)
        Dim val As String = "ON"
        ' A disabled On menu means the timer is running, so "ON" is written; otherwise "OFF". For
        ' example, a running timer at 5 seconds saves the lines "ON" and "5".
        If menuTimerOn.Enabled = True Then
            val = "OFF"
        End If
        sw.WriteLine(val)
        sw.WriteLine(time_interval.ToString())

        ' 正常終了でも必ずStreamWriterを閉じる
        sw.Close()

    End Sub
    ''' <summary>
    ''' Keeps exactly one of the On and Off menu items enabled, which is the state that
    ''' save_refresh_timer reads back.
    ''' </summary>
    Private Sub set_timer_menu_onoff(ByVal f As Boolean)
        menuTimerOn.Enabled = (f = False)
        menuTimerOff.Enabled = f
        timer1.Enabled = f
    End Sub

    Private Sub menuHtml_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles menuHtml.Click

        Dim dt As DateTime = DateTime.Now
        Dim now_str As String = dt.ToString("yyyy/MM/dd-HH:mm:ss")

        Dim htmlname As String
        ' For example, x_dgv = 4 gives the default name "CE_info.html", with a title ending in the
        ' current time.
        htmlname = html_name(x_dgv) & "_info.html"
        Dim title As String
        title = html_name(x_dgv) & " - 情報一覧表　　　　" & now_str
        htmlname = DshDgvHtml.InputHtmFileName(htmlname)
        ' An empty name from the file-name prompt ends the handler without writing a file.
        If htmlname = "" Then
            Exit Sub
        End If

        DshDgvHtml.MakeHtmlFile(Me.dgv, htmlname, title)
        DshDgvHtml.ShowHtml(htmlname)

    End Sub

End Class
