''' <summary>
''' 起動時の画面 (一定時間で閉じる)
''' </summary>
Public Class formIntro

    Private Sub formIntro_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        timer1.Enabled = True
    End Sub

    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick
        timer1.Enabled = False
        Me.Close()
    End Sub
End Class
