' Declares an empty partial piece of the Friend class formDgv inside the GemVbDemoV2 namespace.
Imports GemVbDemoV2.PrinoRix
Namespace Global.GemVbDemoV2
Friend Class formDgv

End Class
End Namespace
