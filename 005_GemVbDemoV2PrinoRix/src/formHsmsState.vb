''' <summary>
''' formMain.fhsms の型 (HSMS 状態の窓; 開く処理はない)
''' </summary>
Public Class formHsmsState
    Inherits System.Windows.Forms.Form
End Class
