' Lets a user browse and exercise the data variables (DVIDs) of one equipment id. On load it fills
' the combo box from a DshDV object's id list, and most buttons then re-resolve the selected entry
' through get_id before reading or writing a property of that one shared dv_class object. Values
' sent to the object are built as unmanaged memory from the text box and freed after the call.
' Returned values are turned into strings by DshLib helpers and written to the log. The form also
' opens a child grid form, tracks it until a window message reports it closed, and on closing
' clears its formid slot and re-enables the main form's button.
Imports ObdeLia

Public Class formDV
    ''' <summary>
    ''' Must be assigned by the caller before the form loads, because Load builds dv_class from it;
    ''' it also selects this form's slot in formid.fDV and is passed on when linked variables are
    ''' shown.
    ''' </summary>
    Public eqid As Integer ' init caller form

    Private fm As formMain             ' top form object
    Private id_count As Integer        ' list item count
    ''' <summary>
    ''' &amp;H2000 is 8192; both arrays below get that many elements (upper bound MAX_ID - 1), and
    ''' the same value is passed to get_id_list as their capacity.
    ''' </summary>
    Private Const MAX_ID As Integer = &H2000
    ''' <summary>
    ''' id_list and name_list are parallel arrays in combo-box order, so cbId.SelectedIndex indexes
    ''' both directly.
    ''' </summary>
    Private id_list(MAX_ID - 1) As UInteger     ' DVID   list
    Private name_list(MAX_ID - 1) As String     ' DV name list
    Private dv_class As DshDV                   ' DshDV class
    ''' <summary>
    ''' Returned by get_id when the selected DVID is not valid.
    ''' </summary>
    Public Const UNDEFID As Integer = -1        ' undefined DVID

    Private f_dgv As formDgv = Nothing   ' pointer to DataGridView

    ' display
    Private disp_DshTMsg As disp_DshTMsg = Nothing

    Private Sub formDV_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fm = formid.fm
        Me.Top = 0
        ' Places this form at the top of the screen, just to the right of the main form.
        Me.Left = fm.Left + fm.Width

        dv_class = New DshDV(eqid)
        ' initialize list
        id_count = dv_class.get_id_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        If (id_count > 0) Then
            For ix As Integer = 0 To id_count - 1
                cbId.Items.Add(name_list(ix))
            Next ix
            ' Setting the index raises SelectedIndexChanged, so refresh_val runs and txtVal shows
            ' the first variable's value.
            cbId.SelectedIndex = 0  ' initial selection
        End If
    End Sub

    Private Sub formDV_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Clearing the slot lets the main form create a fresh instance for this eqid later.
        formid.fDV(eqid) = Nothing   ' reset pointer
        fm.btnDv.Enabled = True
        ' Must run while f_dgv still refers to an open grid form, so the child learns its owner is
        ' closing.
        post_closing()               ' post closing work
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    ''' <summary>
    ''' Maps the combo selection to its DVID, points dv_class at it with set_id and checks valid. It
    ''' returns the id or UNDEFID. Most callers test dv_class.valid afterwards rather than the
    ''' return value.
    ''' </summary>
    Private Function get_id() As Integer
        Dim id As UInteger

        id = id_list(cbId.SelectedIndex)
        dv_class.set_id(id)
        If dv_class.valid = False Then
            OutLog("!! dvid invalid")
            Return UNDEFID
        Else
            OutLog("** dvid = " + id.ToString + " " + name_list(cbId.SelectedIndex))
        End If

        Return id
    End Function

    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        Dim id As Integer
        Dim cnt As Integer

        OutLog("----- DVID List -----")
        id = get_id()
        ' Re-reads the list into the same arrays; the combo items stay as they were loaded.
        cnt = dv_class.get_id_list(id_list, name_list, MAX_ID)
        For ix As Integer = 0 To cnt - 1
            ' Each line is a padded index and id, e.g. ix 3 and id 1001 give "   3. =  1001 "
            ' followed by the name.
            OutLog(" " + ObdeLia.DshLib.LeftPad(ix.ToString, 3) + ". = " + _
                  ObdeLia.DshLib.LeftPad(id_list(ix).ToString, 5) + " " + name_list(ix) + vbLf)
        Next
    End Sub

    Private Sub btnGetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetAll.Click
        Dim id As Integer

        id = get_id()
        disp_v_info.disp_DshDV(dv_class)

    End Sub

    Private Sub btnGetName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetName.Click
        Dim id As Integer

        id = get_id()
        If dv_class.valid = False Then
            Return
        End If

        OutLog(" vname = " + dv_class.name)
    End Sub

    Private Sub btnSetVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetVal.Click
        Dim err As Integer
        Dim id As Integer
        Dim str As String
        Dim ptr As IntPtr

        id = get_id()
        If dv_class.valid = False Then
            Return
        End If

        str = txtVal.Text
        ' The text is converted to unmanaged data in the variable's own format. Every return
        ' before this point comes before the allocation, so each allocation reaches the
        ' FreeCoTaskMem below.
        ptr = DshLib.StringToFormatData(str, dv_class.format)    ' make unmanaged data
        err = dv_class.set_value(ptr)
        If err < 0 Then
            OutLog(" !! set error")
        Else
            OutLog(" set OK")
        End If
        ' ptr must not be used after this release.
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr) ' release unmanaged data
    End Sub

    Private Sub btnGetVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetVal.Click
        Dim id As Integer
        Dim str As String

        id = get_id()
        If dv_class.valid = False Then
            Return
        End If

        ' The raw value pointer is rendered using the variable's format code and its size.
        str = DshLib.DshPtrToFmtDataString(dv_class.value, dv_class.format, dv_class.size)
        OutLog(" value = " + str)
        ' linked variable list
        If dv_class.list_vcount > 0 Then
            OutLog("      - LIST items - v count = " + dv_class.list_vcount.ToString)
            disp_v_info.disp_linked_var(eqid, dv_class.list_vcount, dv_class.list_vid_list, 0)
        End If
        ' Reads the same value a second time through the typed get_value overloads, so both paths
        ' appear in the log.
        get_value_by_format()
    End Sub

    ''' <summary>
    ''' Picks a typed local by format code so the matching get_value overload is called, and sets
    ''' stype as the label. A format not listed leaves cnt at 0 and logs "value not set". For
    ''' example, format 28 uses an Integer and logs "    I4        value = " with the value, stype
    ''' padded to 10 characters.
    ''' </summary>
    Private Sub get_value_by_format()
        Dim b_val As Byte = &H0
        Dim sb_val As SByte = &H0
        Dim us_val As UShort = &H0
        Dim ss_val As Short = &H0
        Dim ui_val As UInteger = &H0
        Dim si_val As Integer = &H0
        Dim ul_val As ULong = &H0
        Dim sl_val As Long = &H0
        Dim f_val As Single = &H0
        Dim d_val As Double = &H0
        Dim bl_val As Boolean = False
        Dim str As String = ""
        Dim stype As String = ""
        Dim sval As String = ""
        Dim cnt As Integer = 0

        OutLog("==== get_value() method ====")

        ' set dv value to v_class
        Select Case dv_class.format
            Case 0
                stype = "L"
                cnt = dv_class.get_value(si_val)
                sval = si_val.ToString

            Case 16
                stype = "A"
                cnt = dv_class.get_value(sval)

            Case 8
                stype = "B"
                cnt = dv_class.get_value(b_val)
                sval = b_val.ToString

            Case 41
                stype = "U1"
                cnt = dv_class.get_value(b_val)
                sval = b_val.ToString

            Case 25
                stype = "I1"
                cnt = dv_class.get_value(sb_val)
                sval = sb_val.ToString

            Case 42
                stype = "U2"
                cnt = dv_class.get_value(us_val)
                sval = us_val.ToString

            Case 26
                stype = "I2"
                cnt = dv_class.get_value(ss_val)
                sval = ss_val.ToString

            Case 44
                stype = "U4"
                cnt = dv_class.get_value(ui_val)
                sval = ui_val.ToString

            Case 28
                stype = "I4"
                cnt = dv_class.get_value(si_val)
                sval = si_val.ToString

            Case 40
                stype = "U8"
                cnt = dv_class.get_value(ul_val)
                sval = ul_val.ToString

            Case 24
                stype = "I8"
                cnt = dv_class.get_value(sl_val)
                sval = sl_val.ToString

            Case 36
                stype = "F4"
                cnt = dv_class.get_value(f_val)
                sval = f_val.ToString

            Case 32
                stype = "F8"
                cnt = dv_class.get_value(d_val)
                sval = d_val.ToString

            Case 9
                stype = "BOOLEAN"
                cnt = dv_class.get_value(bl_val)
                sval = bl_val.ToString

        End Select

        ' A negative count signals an id or format error, and zero means nothing was returned;
        ' only a positive count is printed.
        If cnt < 0 Then
            OutLog(" !! ID or format error ")
            Return
        End If
        If cnt = 0 Then
            OutLog(" >> value not set")
            Return
        End If

        str = "    " + stype.PadRight(10) + "value = " + sval
        OutLog(str)
    End Sub

    Private Sub btnGetNominal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetNominal.Click
        Dim str As String
        Dim id As Integer

        id = get_id()
        If id <> UNDEFID Then dv_class.set_id(id)
        If dv_class.valid = False Then
            Return
        End If

        str = DshLib.DshPtrToFmtDataString(dv_class.nominal, dv_class.format, dv_class.size)
        OutLog(" nominal = " + str)
    End Sub

    Private Sub btnGetMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMin.Click
        Dim str As String
        Dim id As Integer

        id = get_id()
        If dv_class.valid = False Then
            Return
        End If

        ' The min value is rendered with min_size rather than size; the max button likewise uses
        ' max_size.
        str = DshLib.DshPtrToFmtDataString(dv_class.min_value, dv_class.format, dv_class.min_size)
        OutLog(" min = " + str)
    End Sub

    Private Sub btnGetMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMax.Click
        Dim str As String
        Dim id As Integer

        id = get_id()
        If dv_class.valid = False Then
            Return
        End If

        str = DshLib.DshPtrToFmtDataString(dv_class.max_value, dv_class.format, dv_class.max_size)
        OutLog(" max = " + str)
    End Sub

    Private Sub btnGetFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetFormat.Click
        Dim id As Integer

        id = get_id()
        If id <> UNDEFID Then dv_class.set_id(id)
        If dv_class.valid = False Then
            Return
        End If

        OutLog(" vname = " + dv_class.name)
        ' get_ic_name turns the numeric format code into its name for the log.
        OutLog(" fmt = " + ObdeLia.HSMS.get_ic_name(dv_class.format))

    End Sub

    Private Sub btnGetArraySize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetArraySize.Click
        Dim id As Integer

        id = get_id()
        If dv_class.valid = False Then
            Return
        End If

        OutLog(" size = " + dv_class.size.ToString)
    End Sub

    Private Sub btnCheckVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckVal.Click
        Dim err As Integer
        Dim id As Integer
        Dim str As String
        Dim ptr As IntPtr

        id = get_id()
        If dv_class.valid = False Then
            Return
        End If

        str = txtVal.Text
        ptr = DshLib.StringToFormatData(str, dv_class.format)    ' make unmanaged data
        ' check_value reports 0 when the value lies within min and max, -2 when it is below min
        ' and -3 when it is above max; any other result is logged as an id error.
        err = dv_class.check_value(ptr)
        If err = 0 Then
            OutLog(" min >= val <= max")
        ElseIf err = -2 Then
            OutLog(" min < val")
        ElseIf err = -3 Then
            OutLog(" val > max")
        Else
            OutLog(" !! id error")
        End If
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr) ' release unmanaged data
    End Sub

    Private Sub btnGetUnits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetUnits.Click
        Dim id As Integer

        id = get_id()
        If dv_class.valid = False Then
            Return
        End If

        OutLog(" units = " + dv_class.units)
    End Sub

    ' DVID selection
    Private Sub cbId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbId.SelectedIndexChanged

        ' Each new selection reloads the text box with that variable's current value.
        refresh_val()
    End Sub

    Private Sub refresh_val()
        Dim id As Integer
        Dim val As String

        id = get_id()
        ' An invalid id leaves the text box unchanged.
        If id = UNDEFID Then
            Return
        End If
        ' Unlike the log output, this conversion takes only the pointer and format, with no size.
        val = DshLib.ptr_to_string(dv_class.value, dv_class.format)
        txtVal.Text = val
    End Sub

    ' [DataGridVew]
    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Message 3019 comes from the child grid form when it closes. The button is re-enabled and
        ' the reference dropped, so post_closing no longer touches it.
        Select Case m.Msg
            Case 3019 ' ** recv message from child form **
                btnShowDgv.Enabled = True
                f_dgv = Nothing
            Case Else
        End Select

        ' Every message, including 3019, is still passed to the base handler.
        MyBase.WndProc(m)
    End Sub

    Private Sub btnShowDgv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowDgv.Click
        f_dgv = New formDgv
        f_dgv.f_caller = Me       ' set caller form
        f_dgv.set_XDGV(2)         ' set DataGridView mode
        ' The button stays disabled while a grid form is open, which limits this form to one grid
        ' at a time until message 3019 arrives.
        btnShowDgv.Enabled = False
        f_dgv.Show()
    End Sub

    ' closing work
    Private Sub post_closing()
        If f_dgv IsNot Nothing Then
            ' Sets the open grid form's close_flag when this form closes; nothing happens if no
            ' grid form reference is held.
            f_dgv.close_flag = 1
        End If
    End Sub


End Class
