Imports System.Runtime.InteropServices
Imports ObdeLia

Public Class formV
    Private Const MAX_ID As Integer = 700
    Public Const UNDEFID As UInteger = &HFFFFFFFFUI
    Private Const MAX_ARRAY_SIZE As Integer = 5000

    Public eqid As Integer
    Private fm As formMain
    Private v_class As New DshV()

    Private id_list(MAX_ID - 1) As UInteger
    Private name_list(MAX_ID - 1) As String
    Private id_count As Integer
    Private new_asize As Integer = MAX_ARRAY_SIZE
    Private f_dgv As formDgv = Nothing
    Private int4_list(MAX_ARRAY_SIZE - 1) As Integer

    Private max_list_size As Integer = 8
    Private list_vid(7) As UInteger

    Private id1 As UInteger
    Private id2 As UInteger
    Private id3 As UInteger
    Private id4 As UInteger

    Private t1 As Integer = 1000
    Private t2 As Integer = 2000
    Private t3 As Integer = 30000
    Private t4 As Integer = 40000

    Private Sub formV_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fm = formid.fm

        Top = 0
        Left = fm.Left + fm.Width

        v_class = New DshV(eqid, 0UI)

        id_count = v_class.get_id_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        If id_count > 0 Then
            For i As Integer = 0 To id_count - 1
                cbId.Items.Add(name_list(i))
            Next
            cbId.SelectedIndex = 0
        End If

        refresh_val()
    End Sub

    Private Sub formV_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        formid.fV(eqid) = Nothing
        fm.btnV.Enabled = True
        post_closing()
    End Sub

    Private Function get_id() As UInteger
        Dim get_vid As UInteger

        If cbId.SelectedIndex < 0 Then
            OutLog("!! vid invalid")
            Return UNDEFID
        End If

        get_vid = id_list(cbId.SelectedIndex)
        v_class.set_id(get_vid)
        If v_class.valid = False Then
            OutLog("!! vid invalid")
            Return UNDEFID
        End If

        OutLog("** vid = " + get_vid.ToString + " " + name_list(cbId.SelectedIndex))
        Return get_vid
    End Function

    Private Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

#Region "EventHandler"
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Close()
    End Sub

    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        Dim count As Integer
        Dim my_id As UInteger

        OutLog("----- VID List -----")

        my_id = get_id()

        count = v_class.get_id_list(id_list, name_list, MAX_ID)

        For i As Integer = 0 To count - 1
            OutLog("   " _
            + DshLib.LeftPad(i.ToString, 3) _
            + ". = " _
            + DshLib.LeftPad(id_list(i).ToString, 5) _
            + " " _
            + name_list(i) _
            + vbLf)
        Next
    End Sub

    Private Sub btnGetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetAll.Click
        Dim my_id As UInteger
        my_id = get_id()

        disp_v_info.disp_DshV(v_class)
    End Sub

    Private Sub btnGetName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetName.Click
        Dim my_id As UInteger
        my_id = get_id()
        If v_class.valid = False Then Return

        OutLog("    vname = " + v_class.name)
    End Sub

    Private Sub btnSetVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetVal.Click
        Dim my_id As UInteger
        my_id = get_id()
        If v_class.valid = False Then Return

        Dim str_val As String = txtVal.Text
        Dim sv As IntPtr = DshLib.StringToFormatData(str_val, v_class.format)

        If v_class.set_value(sv) < 0 Then
            OutLog("  !! set error")
        Else
            OutLog("  set OK")
        End If

        Marshal.FreeCoTaskMem(sv)
    End Sub

    Private Sub btnGetVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetVal.Click
        Dim my_id As UInteger
        my_id = get_id()
        If v_class.valid = False Then Return

        Dim val_str As String = DshLib.ptr_to_string(v_class.value, v_class.format)

        OutLog("    value   = " + val_str)
        If v_class.list_vcount > 0 Then
            OutLog("      - LIST items - v count = " + System.Convert.ToString(v_class.list_vcount))
            disp_v_info.disp_linked_var(eqid, v_class.list_vcount, v_class.list_vid_list, 0)
        End If

        get_value_by_format()
    End Sub

    Private Sub get_value_by_format()
        Dim msg As String = ""

        Dim b_val As Byte = 0
        Dim sb_val As SByte = 0
        Dim us_val As UShort = 0
        Dim s_val As Short = 0
        Dim ui_val As UInteger = 0
        Dim i_val As Integer = 0
        Dim ul_val As ULong = 0
        Dim l_val As Long = 0
        Dim f_val As Single = 0.0F
        Dim d_val As Double = 0.0
        Dim bool_val As Boolean = False

        Dim fmt_name As String = ""
        Dim val_str As String = ""
        Dim stat As Integer = 0

        OutLog("==== get_value() method ====")

        Select Case v_class.format
            Case ObdeLia.HSMS.ICODE_L
                fmt_name = "L"
                stat = v_class.get_value(i_val)
                val_str = i_val.ToString
            Case ObdeLia.HSMS.ICODE_A
                fmt_name = "A"
                stat = v_class.get_value(val_str)
            Case ObdeLia.HSMS.ICODE_B
                fmt_name = "B"
                stat = v_class.get_value(b_val)
                val_str = b_val.ToString
            Case ObdeLia.HSMS.ICODE_U1
                fmt_name = "U1"
                stat = v_class.get_value(b_val)
                val_str = b_val.ToString
            Case ObdeLia.HSMS.ICODE_I1
                fmt_name = "I1"
                stat = v_class.get_value(sb_val)
                val_str = sb_val.ToString
            Case ObdeLia.HSMS.ICODE_U2
                fmt_name = "U2"
                stat = v_class.get_value(us_val)
                val_str = us_val.ToString
            Case ObdeLia.HSMS.ICODE_I2
                fmt_name = "I2"
                stat = v_class.get_value(s_val)
                val_str = s_val.ToString
            Case ObdeLia.HSMS.ICODE_U4
                fmt_name = "U4"
                stat = v_class.get_value(ui_val)
                val_str = ui_val.ToString
            Case ObdeLia.HSMS.ICODE_I4
                fmt_name = "I4"
                stat = v_class.get_value(i_val)
                val_str = i_val.ToString
            Case ObdeLia.HSMS.ICODE_U8
                fmt_name = "U8"
                stat = v_class.get_value(ul_val)
                val_str = ul_val.ToString
            Case ObdeLia.HSMS.ICODE_I8
                fmt_name = "I8"
                stat = v_class.get_value(l_val)
                val_str = l_val.ToString
            Case ObdeLia.HSMS.ICODE_F4
                fmt_name = "F4"
                stat = v_class.get_value(f_val)
                val_str = f_val.ToString
            Case ObdeLia.HSMS.ICODE_F8
                fmt_name = "F8"
                stat = v_class.get_value(d_val)
                val_str = d_val.ToString
            Case ObdeLia.HSMS.ICODE_BOOLEAN
                fmt_name = "BOOLEAN"
                stat = v_class.get_value(bool_val)
                val_str = bool_val.ToString
        End Select
        If stat < 0 Then
            OutLog(" !! ID or format error ")
        ElseIf stat = 0 Then
            OutLog(" >> value not set")
        Else
            msg = "    " + fmt_name.PadRight(10) + "value = " + val_str
            OutLog(msg)
        End If
    End Sub

    Private Sub btnGetNominal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetNominal.Click
        Dim my_id As UInteger
        my_id = get_id()
        v_class.set_id(my_id)
        If v_class.valid = False Then Return

        Dim str As String = _
            DshLib.DshPtrToFmtDataString(v_class.nominal, v_class.format, v_class.size)

        OutLog("    nominal = " + str)
    End Sub

    Private Sub btnGetMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMin.Click
        Dim my_id As UInteger
        my_id = get_id()
        If v_class.valid = False Then Return

        Dim str As String = _
            DshLib.DshPtrToFmtDataString(v_class.min_value, v_class.format, v_class.min_size)

        OutLog("    min     = " + str)
    End Sub

    Private Sub btnGetMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMax.Click
        Dim my_id As UInteger
        my_id = get_id()
        If v_class.valid = False Then Return

        Dim str As String = _
            DshLib.DshPtrToFmtDataString(v_class.max_value, v_class.format, v_class.max_size)

        OutLog("    max     = " + str)
    End Sub

    Private Sub btnGetFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetFormat.Click
        Dim my_id As UInteger
        my_id = get_id()
        v_class.set_id(my_id)
        If v_class.valid = False Then Return

        OutLog("    vname = " + v_class.name)
        OutLog("    fmt   = " + ObdeLia.HSMS.get_ic_name(v_class.format))
    End Sub

    Private Sub btnGetArraySize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetArraySize.Click
        Dim my_id As UInteger
        my_id = get_id()
        If v_class.valid = False Then Return

        OutLog("    size    = " + v_class.size.ToString)
    End Sub

    Private Sub btnCheckVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckVal.Click
        Dim my_id As UInteger
        my_id = get_id()
        If v_class.valid = False Then Return

        Dim str_val As String = txtVal.Text

        Dim sv As IntPtr = DshLib.StringToFormatData(str_val, v_class.format)

        Dim ckr As Integer = v_class.check_value(sv)

        If ckr = 0 Then
            OutLog("        min >= val <= max")
        ElseIf ckr = -2 Then
            OutLog("        min < val")
        ElseIf ckr = -3 Then
            OutLog("        val > max")
        Else
            OutLog("  !! id error")
        End If

        Marshal.FreeCoTaskMem(sv)
    End Sub

    Private Sub btnGetUnits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetUnits.Click
        Dim my_id As UInteger
        my_id = get_id()
        If v_class.valid = False Then Return

        OutLog("    units = " + v_class.units)
    End Sub
#End Region

    Private Sub cbId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbId.SelectedIndexChanged
        refresh_val()
    End Sub

    Private Sub refresh_val()
        Dim my_id As UInteger
        my_id = get_id()
        If my_id = UNDEFID Then Return

        Dim val_str As String = DshLib.ptr_to_string(v_class.value, v_class.format)

        txtVal.Text = val_str
    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case 3019        ' formDgv closing
                btnShowDgv.Enabled = True
                f_dgv = Nothing
        End Select
        MyBase.WndProc(m)
    End Sub

    Private Sub btnShowDgv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowDgv.Click
        f_dgv = New formDgv
        f_dgv.f_caller = Me
        f_dgv.set_XDGV(3)
        btnShowDgv.Enabled = False

        f_dgv.Show()
    End Sub

    Private Sub post_closing()
        If f_dgv IsNot Nothing Then f_dgv.close_flag = 1
    End Sub

#Region "array-btn"
    Private Sub btnGetArrayVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetArrayVal.Click
        Dim my_id As UInteger
        my_id = get_id()
        If v_class.valid = False Then Return

        get_array_value_by_format()
    End Sub

    Private Sub setup_int4_list()
        For i As Integer = 0 To MAX_ARRAY_SIZE - 1
            int4_list(i) = (i + 5)
        Next
    End Sub

    Private Sub btnSetArrayVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetArrayVal.Click
        setup_int4_list()

        Dim my_id As UInteger
        my_id = get_id()
        If v_class.valid = False Then Return

        Dim set_ptr As IntPtr = Marshal.AllocCoTaskMem(new_asize * 4)
        dsh_lib.hex_dump("*Eng4Class* -- V btnSetArrayVal() ?? Alloc", set_ptr, new_asize * 4)

        Marshal.Copy(int4_list, 0, set_ptr, new_asize)
        dsh_lib.hex_dump("*Eng4Class* -- V btnSetArrayVal()", set_ptr, new_asize * 4)
        If v_class.set_value(set_ptr) < 0 Then
            OutLog("  !! set error")
        Else
            OutLog("  set OK")
        End If

        Marshal.FreeCoTaskMem(set_ptr)
    End Sub

    Private Sub get_array_value_by_format()
        Dim s As Integer
        Dim var_size As Integer = v_class.size
        If (v_class.format = ObdeLia.HSMS.ICODE_B) _
         OrElse (v_class.format = ObdeLia.HSMS.ICODE_A) Then
            OutLog("!! this variable : L or A , no operation")
        Else
            Dim value_ptr As IntPtr = Marshal.AllocCoTaskMem(Math.Max(1024 * 32, var_size * 8))

            s = v_class.get_value(value_ptr)
            If s < 0 Then
                OutLog("!! v_class.get_value() error")
            Else
                disp_data_item.disp_item_data(value_ptr, v_class.format, v_class.size)
            End If

            Marshal.FreeCoTaskMem(value_ptr)
        End If
    End Sub

    Private Sub btnChangeSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeSize.Click
        new_asize = 100
        Dim my_id As UInteger
        my_id = get_id()
        Dim stat As Integer = v_class.resize_array(new_asize)
        If stat < 0 Then
            OutLog("!! v_class.resize_array() error")
        End If
    End Sub

    Private Sub btnChangeSizeZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeSizeZero.Click
        Dim my_id As UInteger
        my_id = get_id()
        Dim stat As Integer = v_class.resize_array(0)
        If stat < 0 Then
            OutLog("!! v_class.resize_array() error")
        End If
    End Sub

    Private Sub setup_vid_list()
        list_vid(0) = 20007
        list_vid(1) = 20006
        list_vid(2) = 20005
        list_vid(3) = 20004
        list_vid(4) = 20003
        list_vid(5) = 20002
        list_vid(6) = 20001
        list_vid(7) = 20000

        Dim vt As New DshV()

        vt.set_id(20000UI) : vt.set_value(201UI)
        vt.set_id(20001UI) : vt.set_value(200UI)
        vt.set_id(20002UI) : vt.set_value(3111UI)
        vt.set_id(20003UI) : vt.set_value(15829UI)
        vt.set_id(20004UI) : vt.set_value(15859UI)
        vt.set_id(20005UI) : vt.set_value(15812UI)
        vt.set_id(20006UI) : vt.set_value(15826UI)
        vt.set_id(20007UI) : vt.set_value(15808UI)
    End Sub

    Private Sub btnVidListSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVidListSize.Click
        Dim my_max_list_size As Integer = Integer.Parse(txtListSize.Text.Trim())
        max_list_size = my_max_list_size
        setup_vid_list()

        Dim my_id As UInteger
        my_id = get_id()

        Dim stat As Integer = v_class.resize_L_VidList(max_list_size)
        If stat < 0 Then
            OutLog("resize_L_VidList() error")
        Else
            OutLog("resize_L_VidList() OK")
        End If
    End Sub

    Private Sub btnVidListSizeZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVidListSizeZero.Click
        max_list_size = 0
        Dim my_id As UInteger
        my_id = get_id()

        Dim stat As Integer = v_class.resize_L_VidList(max_list_size)
        If stat < 0 Then
            OutLog("resize_L_VidListZero() error")
        Else
            OutLog("resize_L_VidListero() OK")
        End If
    End Sub

    Private Sub btnSetListOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetListOne.Click
        Dim stat As Integer = 1

        setup_vid_list()

        Dim my_id As UInteger
        my_id = get_id()

        Dim my_loop As Integer = Math.Min(Integer.Parse(txtVidCount.Text.Trim()), list_vid.Length)
        For i As Integer = 0 To my_loop - 1
            stat = v_class.set_L_VidList(list_vid(i), i)

            If stat < 0 Then
                OutLog("set_L_VidList() error" + "  i=" + i.ToString)
                Exit For
            End If
        Next
        If stat = 0 Then
            OutLog("set_L_VidList() OK")
        End If
    End Sub

    Private Sub btnSetListAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetListAll.Click
        Dim my_loop As Integer = Math.Min(Integer.Parse(txtVidCount.Text.Trim()), list_vid.Length)
        setup_vid_list()

        Dim my_id As UInteger
        my_id = get_id()

        Dim stat As Integer = v_class.set_L_VidList(list_vid, my_loop)
        If stat < 0 Then
            OutLog("set_L_VidList() error")
        Else
            OutLog("set_L_VidList() OK")
        End If
    End Sub
#End Region

    Private Sub btnVset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVset.Click
        id1 = 1
        id2 = 2
        id3 = 8207
        id4 = 8300

        Dim set_value As String

        For i As Integer = 0 To 99
            set_value = t1.ToString
            v_class.set_id(id1)
            v_class.set_value(set_value)

            set_value = t2.ToString
            v_class.set_id(id2)
            v_class.set_value(set_value)

            set_value = t3.ToString
            v_class.set_id(id3)
            v_class.set_value(set_value)

            set_value = t4.ToString
            v_class.set_id(id4)
            v_class.set_value(set_value)

            OutLog("i=" + i.ToString)

            t1 += 100
            t2 += 200
            t3 += 300
            t4 += 500
        Next
    End Sub

End Class
