' Fills a DataGridView with every collection event known to DshCE, one row per linked report.
' show_data fetches the ID list, counts rows, sets up the grid through DshDgv and draws it, then
' writes the cells with disp_data and resizes the form. refresh_dgv later rewrites the cells from
' the same ID list. A temporary DshCE is built and disposed for each ID both when counting rows
' and when writing them.
Imports DshDgvLib

''' <summary>
''' CE - Collection Event; DataGridViewに情報を表形式で表示するクラス
''' </summary>
''' <remarks></remarks>
Friend Class class_dgv_CE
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
    Dim N_CLM As Integer = 6            ' カラム数

    ' カラムヘッダー名
    Dim header() As String = {"番号", "名前", "ID", "CEED", "順位", "Link Report"}
    '
    ' カラムのデフォルト文字列アライメント
    '
    Dim align_list() As DataGridViewContentAlignment = { _
        DataGridViewContentAlignment.MiddleCenter, _
        DataGridViewContentAlignment.MiddleLeft, _
        DataGridViewContentAlignment.MiddleRight, _
        DataGridViewContentAlignment.MiddleCenter, _
        DataGridViewContentAlignment.MiddleCenter, _
        DataGridViewContentAlignment.MiddleLeft}
    '
    ' 各カラムの大きさ(文字数で指定)
    '
    Dim clm_size() As Integer = {5, 28, 6, 6, 6, 28}

    ' カラムの数値
    Const CLM_NAME As Integer = 1       ' カラム１ 名前
    Const CLM_ID As Integer = 2         ' カラム２ ID
    Const CLM_CEED As Integer = 3       ' カラム３ CEED 
    Const CLM_ORDER As Integer = 4      ' カラム４ 順位
    Const CLM_REPORT As Integer = 5     ' カラム５ Link Report

    '
    ' 情報テーブルに展開されている 変数名 リスト
    '
    Dim id_list() As UInteger           ' ID リスト
    Dim name_list() As String           ' 名前 リスト
    Dim id_count As Integer = 0         ' リスト件数

    ''' <summary>
    ''' Used first to ask for the ID list; show_data and disp_data then overwrite it with a DshCE
    ''' per ID.
    ''' </summary>
    Dim ce_class As New ObdeLia.DshCE               ' class DshCE オブジェクト
    Dim class_dgv As New DshDgvLib.DshDgv               ' データを表示するための DshDgv class
    '
    ' form(DataGridView) に表示する各タブのタイトル
    '
    Dim title As String = "CE - 収集イベント一覧表"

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
    ' DataGrid に情報を表示
    '
    Public Sub show_data()
        f_dgv.Text = title                              ' form へタイトル設定

        Call get_id_list()
        '
        ' 表示件数を求める
        ' (Link Report の数を加算する)
        '
        Dim disp_count As Integer = id_count            ' 表示行数

        ' An event with n linked reports takes n rows, and one with none still takes one. For
        ' example, three events with 0, 1 and 3 reports give 3 + (3 - 1) = 5 rows.
        If id_count <= 0 Then
            disp_count = 1          ' "---" を表示するため
        Else
            For i = 0 To id_count - 1
                ce_class = New ObdeLia.DshCE(id_list(i))
                If ce_class.rp_count > 1 Then
                    disp_count += (ce_class.rp_count - 1)
                End If
                ce_class.Dispose()
            Next
        End If

        ' The row count given here is sized to match the x rows that disp_data writes.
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

        Call disp_data()                                        ' データを画面の表に表示

        ' Column 0, the running number, gets its own background color after the data is in.
        class_dgv.SetColumnColor(0, formDgv.CLM0_BACK_COLOR, Color.Black)   ' col 0 の色設定

        adjust_form_size()                      ' DataGridView と Form の大きさを調整

    End Sub
    '
    ' DISP_DATA ; DataGridView に表示する内容を設定する → class_dgv.PutRowData() を呼ぶ
    '
    Private Sub disp_data()

        If id_count = 0 Then            ' 表示するデータが無い
            class_dgv.PutCellData(0, 0, "---")
        Else

            ' dt is reused for every event. Only the first row of an event is written whole; later
            ' rows of the same event set just the order and report cells, so the number, name, ID
            ' and CEED columns show once per event.
            Dim dt(N_CLM - 1) As String    ' データ配列

            Dim x As Integer = 0
            For i = 0 To id_count - 1
                ce_class = New ObdeLia.DshCE(id_list(i))
                ' ------------- DataGridView への設定
                dt(0) = (i + 1).ToString
                dt(1) = ce_class.name
                dt(2) = ce_class.ceid.ToString
                ' The CEED column shows o when the event is enabled and x when it is not.
                If ce_class.enabled Then
                    dt(3) = "o"
                Else
                    dt(3) = "x"
                End If
                Dim j As Integer
                Dim rp_count As Integer = ce_class.rp_count
                If ce_class.rp_count = 0 Then
                    dt(4) = ""
                    dt(5) = ""
                    class_dgv.PutRowData(x, dt)
                    x += 1
                Else
                    For j = 0 To rp_count - 1
                        If j = 0 Then                       ' 1個目の Link Report の場合
                            ' The order column counts linked reports from 0.
                            dt(4) = j.ToString
                            dt(5) = ce_class.rpname_list(j)
                            class_dgv.PutRowData(x, dt)
                        Else                                ' 2個目以降の Link Report の場合
                            class_dgv.PutCellData(CLM_ORDER, x, j.ToString)
                            class_dgv.PutCellData(CLM_REPORT, x, ce_class.rpname_list(j))
                        End If
                        ' x is the grid row and advances once per linked report, while i counts
                        ' events.
                        x += 1
                    Next
                End If
                ce_class.Dispose()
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
    Private Function get_id_list() As Integer
        ' When the count is 0, the arrays are left as they were and disp_data writes only the ---
        ' placeholder.
        id_count = ce_class.get_id_count()

        If id_count > 0 Then
            ReDim id_list(id_count - 1)
            ReDim name_list(id_count - 1)
            Call ce_class.get_id_list(id_list, name_list, id_count)
        End If

        Return id_count
    End Function
    '
    ' DataGridView を更新する
    '
    Public Sub refresh_dgv()
        ' Reuses id_list and the grid size from the last show_data, so it must run after show_data
        ' and picks up no added or removed events.
        class_dgv.ClearAllData()
        disp_data()
    End Sub

End Class
