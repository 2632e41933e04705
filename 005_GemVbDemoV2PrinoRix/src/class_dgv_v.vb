' Fills a DataGridView with the equipment constants, status variables, data variables or all
' variables, chosen by v_index, one row per variable with its current value. show_data sets the
' title and gets IDs from the list class for that kind. It then sets up and draws the grid through
' DshDgv, writes the rows with disp_data and resizes the form. Whatever the kind, each row is read
' through a DshV built from its ID, so format and value come from the same place for all four
' lists.
Imports DshDgvLib

''' <summary>
''' V - EC,SV,ECVAL,DVVAL ; DataGridViewに情報を表形式で表示するクラス
''' </summary>
''' <remarks></remarks>
Friend Class class_dgv_v
    Dim caller As Form = Nothing            ' 呼び出し元Form
    Dim f_dgv As Form = Nothing             ' データ表示するFormオブジェクト
    Dim dgv As DataGridView = Nothing       ' 情報を表示するDataGridViewオブジェクト
    Dim v_index As Integer = 0              ' 配列-Index値

    Dim MAX_VISIBLE_ROW_COUNT As Integer = 40   ' テーブルに表示可能な最大行数
    '
    ' カラム設定に関する情報
    '
    Dim CHAR_SIZE As Integer = 8        ' 1 文字が 8 ドット単位の大きさ
    Dim ROW_HEIGHT As Integer = 16      ' 行の高さ
    Dim N_CLM As Integer = 5            ' カラム数

    ' カラムヘッダー名
    Dim header() As String = {"番号", "名前", "ID", "ﾌｫｰﾏｯﾄ", "  値"}
    '
    ' カラムのデフォルト文字列アライメント
    '
    Dim align_list() As DataGridViewContentAlignment = { _
        DataGridViewContentAlignment.MiddleCenter, _
        DataGridViewContentAlignment.MiddleLeft, _
        DataGridViewContentAlignment.MiddleRight, _
        DataGridViewContentAlignment.MiddleCenter, _
        DataGridViewContentAlignment.MiddleLeft}
    '
    ' 各カラムの大きさ(文字数で指定)
    '
    Dim clm_size() As Integer = {5, 28, 6, 6, 48}
    '
    ' カラムの数値
    '
    Const CLM_NAME As Integer = 1       ' カラム１ 名前
    Const CLM_ID As Integer = 2         ' カラム２ ID
    Const CLM_FMT As Integer = 3        ' カラム３ フォーマット
    Const CLM_VAL As Integer = 4        ' カラム４ 値
    '
    ' 情報テーブルに展開されている 変数名 リスト
    '
    Dim id_list() As UInteger           ' ID リスト
    Dim name_list() As String           ' 名前 リスト
    Dim v_count As Integer = 0          ' リスト件数

    Dim v_class As ObdeLia.DshV = Nothing           ' class DshV オブジェクト
    Dim class_dgv As New DshDgvLib.DshDgv               ' データを表示するための DshDgv class
    '
    ' form(DataGridView) に表示する各タブのタイトル
    '
    Dim title() As String = {
                     "EC - 装置定数一覧表", "SV - 装置状態変数一覧表", "DVVAL - 装置データ変数一覧表", _
                     "V  - 装置変数"}
    '
    ' DataGridView に表示する（外部に)公開している関数群
    '
    ' コンストラクタ
    '
    Public Sub New( _
                        ByVal caller As Form, _
                        ByVal f_dgv As Form, _
                        ByVal dgv As DataGridView, _
                        ByVal v_index As Integer)

        Me.caller = caller
        Me.f_dgv = f_dgv
        Me.dgv = dgv
        Me.v_index = v_index
    End Sub
    '
    ' DataGridView に情報を表示
    '
    Public Sub show_data()
        ' title is indexed by v_index, so v_index must be 0 to 3; any other value throws here
        ' before get_v_list runs.
        f_dgv.Text = title(v_index)                             ' form へタイトル設定

        Call get_v_list()

        ' Unlike the CE and Report tables, each variable takes exactly one row, so the row count
        ' is just v_count, with one row kept for the placeholder when there are none.
        Dim disp_count As Integer = v_count                               ' 表示データ件数
        If v_count <= 0 Then disp_count = 1     ' "---" を表示するため

        class_dgv.InitSet(dgv, N_CLM, disp_count, CHAR_SIZE, ROW_HEIGHT, MAX_VISIBLE_ROW_COUNT) ' 初期設定
        '
        ' カラムヘッダーの名前(column_name)とカラムサイズ(column_size)を設定
        '
        class_dgv.SetHeaderColumnSize(clm_size, header)         ' カラムサイズとカラム名の設定
        class_dgv.SetColumnAlignment(align_list)                ' デフォルト文字列アライメント
        class_dgv.SetColumnHeaderBackColor(formDgv.CLM_HEADER_BACK_COLOR)   ' ヘッダー背景色
        class_dgv.SetColor(Color.White, Color.Black)            ' テーブル - 背景と文字の色
        '
        ' DataGridView へ表示
        '   下で全てのデータを表示しているため，その後ではヘッダー名と表示データ列数が一致しないため
        '
        class_dgv.Draw()

        Call disp_data()                        ' データを画面の表に表示

        adjust_form_size()                      ' DataGridView と Form の大きさを調整

        ' Column 0 gets its own background color after the form has been resized.
        class_dgv.SetColumnColor(0, formDgv.CLM0_BACK_COLOR, Color.Black)   ' col 0 の色設定

    End Sub
    '
    ' DISP_DATA ; DataGridView に表示する内容を設定する → class_dgv.PutRowData() を呼ぶ
    '
    Private Sub disp_data()

        If v_count = 0 Then            ' 表示するデータが無い
            class_dgv.PutCellData(0, 0, "---")
        Else

            Dim dv As ObdeLia.DshV = Nothing
            ' dt is filled whole for every variable, so no cell keeps a value from the previous
            ' row.
            Dim dt(N_CLM - 1) As String    ' データ配列

            For i = 0 To v_count - 1
                dv = New ObdeLia.DshV(id_list(i))
                ' ------------- DataGridView への設定
                dt(0) = (i + 1).ToString
                dt(1) = dv.name
                dt(2) = dv.id.ToString
                ' The format code is shown by its name from HSMS.get_ic_name, and the value is
                ' converted to text by DshLib.ptr_to_string using that same format.
                dt(3) = ObdeLia.HSMS.get_ic_name(dv.format)
                dt(4) = ObdeLia.DshLib.ptr_to_string(dv.value, dv.format)

                ' Row i matches variable i, since there is one row per variable.
                class_dgv.PutRowData(i, dt)

                ' Each DshV is disposed after its row is written, so values are read fresh on each
                ' call to disp_data.
                dv.Dispose()
            Next
        End If
    End Sub
    '
    ' フォームのサイズを変更する - informationタブ(tab index = 0)のフォームの大きさ
    '
    Private Sub adjust_form_size()
        class_dgv.AdjustFormSize(f_dgv, 2, 0, True)
    End Sub
    '
    ' IDリストを求める
    '
    Private Function get_v_list() As Integer
        ' Each case asks a different list class for the count and then the IDs and names. The
        ' arrays are reallocated only when the count is positive, so with none they keep their
        ' earlier contents.
        Select Case v_index
            Case 0      ' "EC - 装置定数一覧表"
                Dim ec_class As New ObdeLia.DshEC
                v_count = ec_class.get_id_count()
                If v_count > 0 Then
                    ReDim id_list(v_count - 1)
                    ReDim name_list(v_count - 1)
                    Call ec_class.get_id_list(id_list, name_list, v_count)
                End If
            Case 1      ' "SV - 装置状態変数一覧表"
                Dim sv_class As New ObdeLia.DshSV
                v_count = sv_class.get_id_count()
                If v_count > 0 Then
                    ReDim id_list(v_count - 1)
                    ReDim name_list(v_count - 1)
                    Call sv_class.get_id_list(id_list, name_list, v_count)
                End If
            Case 2      ' "DVVAL - 装置データ変数一覧表"
                Dim dv_class As New ObdeLia.DshDV
                v_count = dv_class.get_id_count()
                If v_count > 0 Then
                    ReDim id_list(v_count - 1)
                    ReDim name_list(v_count - 1)
                    Call dv_class.get_id_list(id_list, name_list, v_count)
                End If
            Case 3
                Dim v_class As New ObdeLia.DshV
                v_count = v_class.get_id_count()
                If v_count > 0 Then
                    ReDim id_list(v_count - 1)
                    ReDim name_list(v_count - 1)
                    Call v_class.get_id_list(id_list, name_list, v_count)
                End If
                v_class.Dispose()
        End Select
        Return v_count
    End Function
    '
    ' DataGridView を更新する
    '
    Public Sub refresh_dgv()
        class_dgv.ClearAllData()
        ' Reuses the ID list and grid size from the last show_data but builds a new DshV per ID,
        ' so current values are shown without adding or removing rows.
        disp_data()
    End Sub

End Class
