' Fills a DataGridView on a separate form with one row per alarm known to the library. It fetches
' the alarm ID list, sizes and styles the grid through the DshDgv helper, then builds each row
' from a DshAlarm created for that ID. show_data must run first because it loads id_list and
' id_count. refresh_dgv only clears the grid and rewrites the rows from that stored list.
Option Explicit On
Option Strict On

Imports ObdeLia

Imports System.Windows.Forms
Imports System.Drawing

Class class_dgv_Alarm

  Private caller As Form = Nothing
  Private f_dgv As Form = Nothing
  Private dgv As DataGridView = Nothing
  Private v_index As Integer = 0

  Private MAX_VISIBLE_ROW_COUNT As Integer = 40
  Private CHAR_SIZE As Integer = 8
  Private ROW_HEIGHT As Integer = 16

  ''' <summary>
  ''' header, align_list and clm_size each hold N_CLM entries in column order; adding a column means
  ''' extending all three and the str array in disp_data.
  ''' </summary>
  Private N_CLM As Integer = 6

  Private header() As String = {"番号", "名前", "ID", "ALED", "ALCD", "ALTX"}

  Private align_list() As DataGridViewContentAlignment = {DataGridViewContentAlignment.MiddleCenter, _
                                DataGridViewContentAlignment.MiddleLeft, _
                                DataGridViewContentAlignment.MiddleRight, _
                                DataGridViewContentAlignment.MiddleCenter, _
                                DataGridViewContentAlignment.MiddleRight, _
                                DataGridViewContentAlignment.MiddleLeft}

  Private clm_size() As Integer = {5, 28, 6, 6, 6, 50}

  Private Const CLM_NAME As Integer = 1
  Private Const CLM_ID As Integer = 2
  Private Const CLM_ALED As Integer = 3
  Private Const CLM_ALCD As Integer = 4
  Private Const CLM_ALTX As Integer = 5

  ''' <summary>
  ''' Filled by get_id_list; when id_count is zero or negative the arrays are not allocated.
  ''' </summary>
  Private id_list() As UInt32
  Private name_list() As String
  Private id_count As Integer = 0

  Private al_class As New DshAlarm
  Private class_dgv As New DshDgvLib.DshDgv

  Private title As String = "Alarm - アラーム情報一覧表"

  Public Sub New(ByVal caller As Form, _
                 ByVal f_dgv As Form, _
                 ByVal dgv As DataGridView, _
                 ByVal v_index As Integer)
    Me.caller = caller
    Me.f_dgv = f_dgv
    Me.dgv = dgv
    Me.v_index = v_index
  End Sub

  Public Sub show_data()

    f_dgv.Text = title

    get_id_list()

    Dim i As Integer
    ' The grid always gets at least one row, so an empty list still has a cell for the "---"
    ' placeholder.
    i = id_count
    If id_count <= 0 Then
      i = 1
    End If

    class_dgv.InitSet(dgv, N_CLM, i, CHAR_SIZE, ROW_HEIGHT, MAX_VISIBLE_ROW_COUNT)

    class_dgv.SetHeaderColumnSize(clm_size, header)
    class_dgv.SetColumnAlignment(align_list)
    class_dgv.SetColumnHeaderBackColor(formDgv.CLM_HEADER_BACK_COLOR)
    class_dgv.SetColor(Color.White, Color.Black)

    class_dgv.Draw()
    disp_data()

    class_dgv.SetColumnColor(0, formDgv.CLM0_BACK_COLOR, Color.Black)

    adjust_form_size()
  End Sub
  Private Sub disp_data()
    ' Only an exact zero writes the placeholder; a negative count skips both this and the loop,
    ' leaving the single row blank.
    If id_count = 0 Then
      class_dgv.PutCellData(0, 0, "---")
      Exit Sub
    End If

    ' 一覧データを一行表示
    Dim str(N_CLM - 1) As String
    Dim r_no As Integer = 0
    Dim i As Integer
    ' Releases the instance from the field initialiser before the loop replaces it for each row.
    al_class.Dispose()
    For i = 0 To id_count - 1

      ' Each row uses its own PrilavelAlarm, disposed once its fields are copied.
      al_class = New DshAlarm(id_list(i))

      ' str is reused for every row and handed to PutRowData before the next pass overwrites it;
      ' for example, an enabled alarm third in the list gives "3", its name, its ALID, "o", its
      ' ALCD and its ALTX.
      str(0) = (i + 1).ToString
      str(1) = al_class.name
      str(2) = al_class.alid.ToString
      If al_class.enabled = True Then
        str(3) = "o"
      Else
        str(3) = "x"
      End If
      str(4) = al_class.alcd.ToString
      str(5) = al_class.altx

      ' データ行の設定
      class_dgv.PutRowData(r_no, str)

      r_no = r_no + 1

      al_class.Dispose()

    Next i
  End Sub
  Private Sub adjust_form_size()
    class_dgv.AdjustFormSize(f_dgv, 2, 0, True, False)
  End Sub

  ' ---- アラームのＩＤリストを取得 ----------------
  '   -> なし
  '   <- アラーム数（ -1=エラー）
  Private Function get_id_list() As Integer

    ' A count of -1 marks an error; show_data ignores the return value and relies on id_count.
    id_count = al_class.get_id_count()
    If id_count <= 0 Then Return id_count

    ReDim id_list(id_count - 1)
    ReDim name_list(id_count - 1)

    al_class.get_id_list(id_list, name_list, id_count)

    Return id_count

  End Function

  ''' <summary>
  ''' Rewrites the rows without resizing the grid, so the row count set by show_data must still fit
  ''' id_count.
  ''' </summary>
  Public Sub refresh_dgv()
    class_dgv.ClearAllData()
    disp_data()

  End Sub

End Class
