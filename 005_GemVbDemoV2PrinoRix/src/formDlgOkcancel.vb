''' <summary>
''' OK / Cancel の確認ダイアログ (OK で result = True)
''' </summary>
Public Class formDlgOkcancel

    Public Shared result As Boolean
    Public caption As String
    Public message As String

    Private Sub formDlgOkcancel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = caption
        labMsg.Text = message
        result = False
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        result = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        result = False
        Me.Close()
    End Sub
End Class
