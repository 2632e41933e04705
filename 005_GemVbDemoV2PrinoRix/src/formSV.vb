Imports ObdeLia

Public Class formSV
    Private Const MAX_ID As Integer = 4096
    Public Const UNDEFID As UInteger = &HFFFFFFFFUI

    Private id_list(MAX_ID - 1) As UInteger
    Private name_list(MAX_ID - 1) As String

    Public eqid As Integer
    Private fm As formMain
    Private f_dgv As formDgv = Nothing

    Private id_count As Integer
    Private sv_class As DshSV

    Private Sub formSV_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fm = formid.fm
        Me.Top = 0
        Me.Left = fm.Left + fm.Width

        sv_class = New DshSV(eqid)
        id_count = sv_class.get_id_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        If id_count > 0 Then
            For i As Integer = 0 To id_count - 1
                cbId.Items.Add(name_list(i))
            Next
            cbId.SelectedIndex = 0
        End If
        refresh_val()
    End Sub

    Private Sub formSV_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        formid.fSV(eqid) = Nothing
        fm.btnSv.Enabled = True
        post_closing()
        class_form_info.reset_form_info(eqid, class_form_info.FX_SV)
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    Private Function get_id() As UInteger
        If cbId.SelectedIndex < 0 Then
            OutLog("!! svid invalid")
            Return UNDEFID
        End If
        Dim id As UInteger = id_list(cbId.SelectedIndex)
        sv_class.set_id(id)
        If sv_class.valid = False Then
            OutLog("!! svid invalid")
            Return UNDEFID
        End If
        OutLog("** svid = " + id.ToString + " " + name_list(cbId.SelectedIndex))
        Return id
    End Function

    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        OutLog("----- SVID List -----")
        Dim svid As UInteger = get_id()

        Dim count As Integer = sv_class.get_id_list(id_list, name_list, MAX_ID)
        For i As Integer = 0 To count - 1
            OutLog("   " + DshLib.LeftPad(i.ToString, 3) + ". = " + _
                DshLib.LeftPad(id_list(i).ToString, 5) + " " + name_list(i) + vbLf)
        Next
    End Sub

    Private Sub btnGetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetAll.Click
        Dim svid As UInteger = get_id()
        disp_v_info.disp_DshSV(sv_class)
    End Sub

    Private Sub btnGetName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetName.Click
        If get_id() = UNDEFID Then Return
        OutLog("    vname = " + sv_class.name)
    End Sub

    Private Sub btnSetVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetVal.Click
        If get_id() = UNDEFID Then Return
        Dim ptr As IntPtr = DshLib.StringToFormatData(txtVal.Text, sv_class.format)
        Dim ret As Integer = sv_class.set_value(ptr)
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr)
        If ret < 0 Then
            OutLog("  !! set error")
        Else
            OutLog("  set OK")
        End If
    End Sub

    Private Sub btnGetVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetVal.Click
        If get_id() = UNDEFID Then Return
        OutLog("    value   = " + DshLib.ptr_to_string(sv_class.value, sv_class.format))
        If sv_class.list_vcount > 0 Then
            OutLog("      - LIST items - v count = " + sv_class.list_vcount.ToString)
            disp_v_info.disp_linked_var(eqid, sv_class.list_vcount, sv_class.list_vid_list, 0)
        End If
    End Sub

    Private Sub btnGetNominal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetNominal.Click
        If get_id() = UNDEFID Then Return
        OutLog("    nominal = " + DshLib.DshPtrToFmtDataString(sv_class.nominal, sv_class.format, sv_class.size))
    End Sub

    Private Sub btnGetMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMin.Click
        If get_id() = UNDEFID Then Return
        OutLog("    min     = " + DshLib.DshPtrToFmtDataString(sv_class.min_value, sv_class.format, sv_class.size))
    End Sub

    Private Sub btnGetMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMax.Click
        If get_id() = UNDEFID Then Return
        OutLog("    max     = " + DshLib.DshPtrToFmtDataString(sv_class.max_value, sv_class.format, sv_class.size))
    End Sub

    Private Sub btnGetFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetFormat.Click
        If get_id() = UNDEFID Then Return
        OutLog("    vname = " + sv_class.name)
        OutLog("    fmt   = " + HSMS.get_ic_name(sv_class.format))
    End Sub

    Private Sub btnGetArraySize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetArraySize.Click
        If get_id() = UNDEFID Then Return
        OutLog("    size    = " + sv_class.size.ToString)
    End Sub

    Private Sub btnGetUnits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetUnits.Click
        If get_id() = UNDEFID Then Return
        OutLog("    units = " + sv_class.units)
    End Sub

    Private Sub cbId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbId.SelectedIndexChanged
        refresh_val()
    End Sub

    Private Sub refresh_val()
        If get_id() = UNDEFID Then Return
        txtVal.Text = DshLib.ptr_to_string(sv_class.value, sv_class.format)
    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' formDgv closing
        If m.Msg = 3019 Then
            btnShowDgv.Enabled = True
            f_dgv = Nothing
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub btnShowDgv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowDgv.Click
        f_dgv = New formDgv
        f_dgv.f_caller = Me
        f_dgv.set_XDGV(formDgv.XDGV_SV)
        btnShowDgv.Enabled = False
        f_dgv.Show()
    End Sub

    Private Sub post_closing()
        If f_dgv IsNot Nothing Then f_dgv.close_flag = 1
    End Sub
End Class
