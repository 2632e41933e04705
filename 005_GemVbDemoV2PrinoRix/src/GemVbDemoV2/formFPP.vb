' Builds the partial form, running designer-generated component setup before any added
' initialization.
Imports GemVbDemoV2.PrinoRix
Namespace Global.GemVbDemoV2
Partial Friend Class formFPP

    Public Sub New()
        '
        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        '
        InitializeComponent()
        '
        ' InitializeComponent() 呼び出しの後で、初期化を追加します。
        '

    End Sub

End Class
End Namespace
