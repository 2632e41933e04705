Imports GemVbDemoV2.PrinoRix
Namespace Global.GemVbDemoV2
''' <summary>
''' Controls, layout and the 1 to 10 second choices come from InitializeComponent.
''' </summary>
Friend Class formTimerValue
End Class
End Namespace
