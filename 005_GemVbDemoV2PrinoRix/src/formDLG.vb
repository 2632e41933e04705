''' <summary>
''' Dialog that shows a caption, label and editable text, then reports back through result (0 after
''' OK, 1 otherwise) and newmsg, which callers read once it closes.
''' </summary>
Public Class formDLG

    Public result As Integer
    Public newmsg As String

    Private Sub formDLG_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = 200
        Me.Left = 400
        ' Defaults to 1 so closing the window without either button counts as a cancel.
        result = 1
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        result = 0
        newmsg = txtMsg.Text
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        result = 1
        Me.Close()
    End Sub
    Public Sub setCaption(ByVal str As String)
        Me.Text = str
    End Sub
    Public Sub setLabCap(ByVal str As String)
        labCap.Text = str
    End Sub

    Public Sub setMsg(ByVal str As String)
        txtMsg.Text = str
        ' Seeds newmsg so it keeps the given text even if OK is never pressed.
        newmsg = str
    End Sub
End Class
