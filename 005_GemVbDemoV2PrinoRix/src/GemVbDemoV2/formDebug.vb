' Declares an empty formDebug class in GemVbDemoV2, placed at root level by Global.
Imports GemVbDemoV2.PrinoRix
Namespace Global.GemVbDemoV2
Class formDebug

End Class
End Namespace
