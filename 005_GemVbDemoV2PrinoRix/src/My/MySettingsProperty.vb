Option Strict On
Option Explicit On


Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.GemVbDemoV2.PrinoRix.My.MySettings
            Get
                Return Global.GemVbDemoV2.PrinoRix.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
