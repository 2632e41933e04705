Imports GemVbDemoV2.PrinoRix
Namespace Global.GemVbDemoV2
Partial Friend Class formAL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls and timer1 stay Nothing until InitializeComponent runs here.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
End Class
End Namespace
