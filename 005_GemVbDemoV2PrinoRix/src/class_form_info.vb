'
'   Form の管理
'       Formのポインタを管理(配列で管理)
'       Form が開かれたとき，ポインタを登録
'       Form が閉じられたとき, ポインタを登録解除
'           Close()は削除されたときは呼ばれない. 
'           でも Close()は終了時必ず呼ばれるのがよい
'
''' <summary>
''' FX_ values are the column indexes of form_tab, and FX_MAX is the column count. A new form index
''' must be below FX_MAX, so FX_MAX must grow with it.
''' </summary>
Friend Class class_form_info
    '
    ' form index - EC, SV, ECVAL, DVVAL,  
    ' 
    Public Const FX_EC As Integer = 0               ' FORM EC
    Public Const FX_SV As Integer = 1               ' FORM SV
    Public Const FX_DV As Integer = 2               ' FORM DVVAL
    Public Const FX_V As Integer = 3                '
    Public Const FX_TRACE As Integer = 4            '
    Public Const FX_LIMIT As Integer = 5            '
    Public Const FX_CE As Integer = 6               ' FORM CE
    Public Const FX_RP As Integer = 7               ' FORM Report
    Public Const FX_AL As Integer = 8               ' FORM Alarm
    Public Const FX_PP As Integer = 9               ' FORM PP
    Public Const FX_FPP As Integer = 10                    '
    Public Const FX_RCP As Integer = 11             ' FORM RCP
    Public Const FX_CAR As Integer = 12             ' form CAR
    Public Const FX_SUBST As Integer = 13           ' form SUBST
    Public Const FX_TERM_MSG As Integer = 14        ' FORM Terminal Message - S2F10, S2F12

    Public Const FX_CJ As Integer = 15              ' form Control Job
    Public Const FX_PRJ As Integer = 16             ' form Process Job
    Public Const FX_SPOOL As Integer = 17           ' form Spool

    Public Const FX_SEND_REQ As Integer = 18        ' form send request

    Public Const FX_WP As Integer = 19              ' form WP - Wafer Processing Recipe

    Public Const FX_ACK As Integer = 20             ' FORM SEND(REQ) & ACK 情報
    Public Const FX_CLASS_DBG As Integer = 21       ' デバッグ用　データ表示
    Public Const FX_PORT As Integer = 22            ' PORT 設定

    Public Const FX_S2F41 As Integer = 23           ' Reveive Spool Cancel Request
    Public Const FX_S2F49 As Integer = 24           ' Receive Extended Spool Transfer Request
    Public Const FX_S3F17 As Integer = 25           ' San Receive 
    Public Const FX_ACKSET As Integer = 26
    Public Const FX_MAX As Integer = 27
    ''' <summary>
    ''' Rows of form_tab, one per equipment. eq is not range-checked, so a value outside 0 to 7
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Public Const FX_MAX_EQ As Integer = 8           ' 装置数

    '' set_form_info に渡す form の種類
    Public Enum FORMCLASS_TYPE
        CLASS_EC = FX_EC
        CLASS_SV = FX_SV
        CLASS_DV = FX_DV
        CLASS_V = FX_V
        CLASS_TRACE = FX_TRACE
        CLASS_LIMIT = FX_LIMIT
        CLASS_CE = FX_CE
        CLASS_RP = FX_RP
        CLASS_AL = FX_AL
        CLASS_PP = FX_PP
        CLASS_FPP = FX_FPP
        CLASS_RCP = FX_RCP
        CLASS_CAR = FX_CAR
        CLASS_SUBST = FX_SUBST
        CLASS_S10F1 = FX_TERM_MSG
        CLASS_CJ = FX_CJ
        CLASS_PRJ = FX_PRJ
        CLASS_SPOOL = FX_SPOOL
        CLASS_SendReq = FX_SEND_REQ
        CLASS_PORT = FX_PORT
        CLASS_S2F41 = FX_S2F41
        CLASS_S2F49 = FX_S2F49
        CLASS_S3F17 = FX_S3F17
    End Enum

    '' Form情報テーブル
    Private Shared form_tab(FX_MAX_EQ - 1, FX_MAX - 1) As Form
    '
    ' Form ポインタ登録
    '
    Public Shared Sub set_form_info(ByVal eq As Integer, ByVal fx As Integer, ByVal f As Form)
        If fx < 0 OrElse fx > FX_MAX Then
            Exit Sub
        End If
        ' Registering also gives the form the main form's icon.
        form_tab(eq, fx) = f
        f.Icon = formMain.Icon
    End Sub
    '
    ' Form の登録解除
    '
    Public Shared Sub reset_form_info(ByVal eq As Integer, ByVal fx As Integer)
        If fx < 0 OrElse fx >= FX_MAX Then
            Exit Sub
        End If
        form_tab(eq, fx) = Nothing
    End Sub
    '
    ' open されている全ての form を close する
    '
    Public Shared Sub close_all_form()
        ' The loop bounds 7 and FX_ACKSET equal FX_MAX_EQ - 1 and FX_MAX - 1. They must follow if
        ' either constant changes.
        Dim i, j As Integer
        For i = 0 To 7
            For j = 0 To FX_ACKSET
                If form_tab(i, j) IsNot Nothing Then
                    ' The form is closed before its slot is cleared, so each open form gets its
                    ' Close call.
                    form_tab(i, j).Close()
                    form_tab(i, j) = CType(Nothing, Form)
                End If
            Next
        Next
    End Sub
End Class
