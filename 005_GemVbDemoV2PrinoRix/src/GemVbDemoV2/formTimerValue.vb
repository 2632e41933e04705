Imports GemVbDemoV2.PrinoRix
Namespace Global.GemVbDemoV2
''' <summary>
''' Controls, layout and the 1 to 10 second choices come from InitializeComponent.
''' </summary>
Friend Class formTimerValue
    ''' <summary>
    ''' Set by the caller before the form loads; Load copies it into both the text box and the
    ''' interval combo box.
    ''' </summary>
    Public cur_time_value As Integer
    ''' <summary>
    ''' Handle that receives the chosen seconds; the caller sets it before OK is clicked.
    ''' </summary>
    Public f_h As IntPtr

    Private Sub formTimerValue_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtV.Text = cur_time_value.ToString()
        cbInterval.Text = cur_time_value.ToString()
    End Sub

    '' 秒数を message 3018 で formDgv に送る
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim sec As Integer
        ' Blank, non-numeric or below-1 input (for example "0") returns without sending, so the
        ' dialog stays open.
        If Not Integer.TryParse(cbInterval.Text.Trim(), sec) OrElse sec < 1 Then Return
        ' The seconds go in the third argument and 0 in the fourth.
        WinAPI.SendMessage(f_h, 3018, sec, 0)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
End Namespace
