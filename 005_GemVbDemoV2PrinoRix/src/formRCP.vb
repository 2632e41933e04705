' Manages recipes for one equipment slot (eqid) through a DshRecipe object. It lists recipe IDs in
' the combo box, allocates, sets, gets and deletes recipe information, and sends S15 requests
' whose replies arrive later in Shared callbacks. Load must run first: it creates rcp_class and
' fills id_list and name_list through setup_list. The handlers index id_list by
' cbId.SelectedIndex, which works because setup_list adds combo items in array order. Each send
' handler stores a new response object in a field and passes it with a Shared delegate; the
' callback logs end_status, displays the reply only when it is 0, then disposes the response.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports ObdeLia
Public Class formRCP

    Public Sub New()
        ' Both arrays get MAX_ID slots (indexes 0 to 255), matching the capacity later passed to
        ' get_id_list.
        id_list = New String(MAX_ID - 1) {}
        name_list = New String(MAX_ID - 1) {}

        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Read in Load to build rcp_class and in FormClosing to clear this form's formid.fRCP slot, so
    ''' it has to be set before the form loads.
    ''' </summary>
    Public eqid As Integer          '枠ID

    Private fm As formMain          '親フォーム

    Const MAX_ID = 256
    ''' <summary>
    ''' Count of valid entries in id_list and name_list from the last get_id_list call; slots beyond
    ''' it keep old contents.
    ''' </summary>
    Private id_count As Integer
    Private id_list As String()
    Private name_list As String()
    Private rcp_class As DshRecipe

    Private Sub formRCP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = 0
        ' Places the form at the top of the screen, directly to the right of the parent form.
        fm = formid.fm
        Me.Left = fm.Left + fm.Width

        ' The ID given here is only a placeholder; set_id and get(id) supply the real recipe ID
        ' later.
        rcp_class = New DshRecipe(eqid, " ")
        setup_list()
    End Sub
    Private Sub formRCP_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Clearing the slot is how callback_S15F13 learns that the form is gone.
        formid.fRCP(eqid) = Nothing
        fm.btnRcp.Enabled = True

    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub
    Private Sub setup_list()
        ' get_id_list fills both arrays up to MAX_ID entries and returns the count.
        id_count = rcp_class.get_id_list(id_list, name_list, MAX_ID)

        cbId.Items.Clear()
        ' Items.Clear leaves SelectedIndex at -1. With no IDs, the index stays -1, so the Set, Get
        ' and Delete handlers return without doing anything.
        cbId.Text = "----"

        If id_count > 0 Then
            For i As Integer = 0 To id_count - 1
                cbId.Items.Add(id_list(i))
            Next
            ' Selecting item 0 keeps combo index i aligned with id_list(i); for example, three IDs
            ' give items 0 to 2.
            cbId.SelectedIndex = 0
        End If
    End Sub
    Private Sub OutLog(ByVal str As String)
        ' Every log entry gets a line feed appended, so an empty argument writes a blank line.
        DshLog.log(str & vbLf)
    End Sub
    Private Sub disp_rcp_class()
        disp_rcp_info.disp_DshRecipe(rcp_class)
        OutLog("")
    End Sub
    Private Sub btnAlloc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlloc.Click
        Dim dlg_id_str = ""

        Dim ret As Integer
        ' dlg_id_str is used only when DlgBox returns 0.
        ret = dlg_id.DlgBox("Allocate RCPID ", "AllocateするRCPIDを入力してください。", "RCPID001", dlg_id_str)
        If ret = 0 Then
            Dim ei As Integer

            ei = rcp_class.alloc_id(dlg_id_str)
            OutLog(" rcp_class.alloc_id() ei = " + ei.ToString())

            ' Reloads the list so the new ID appears, then selects it. If no entry matches, for
            ' example because the allocation failed, the selection stays on item 0.
            setup_list()
            'リスト内にセット
            For i As Integer = 0 To id_count - 1
                If id_list(i) = dlg_id_str Then
                    cbId.SelectedIndex = i
                    Return
                End If
            Next
        End If
    End Sub
    Private Sub btnGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetList.Click
        ' Each logged line shows the index padded to 3 characters by DshLib.LeftPad. setup_list
        ' then fetches the list again to refresh the combo.
        id_count = rcp_class.get_id_list(id_list, name_list, MAX_ID)

        For i As Integer = 0 To id_count - 1
            OutLog(" " & DshLib.LeftPad(i.ToString(), 3) & ". = " & id_list(i) & vbLf)
        Next
        setup_list()
    End Sub

    Private Sub btnSetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetInfo.Click
        ' cbId.SelectedIndex must point into the list loaded by setup_list; with none selected
        ' there is nothing to set.
        If cbId.SelectedIndex < 0 Then Return
        ' Points rcp_class at the selected ID, copies the form fields into it, then writes it with
        ' set(). If set_rcpinfo returns nonzero, nothing is written.
        rcp_class.set_id(id_list(cbId.SelectedIndex))
        Dim ret As Integer = set_rcpinfo()
        If ret <> 0 Then
            Return
        End If
        Dim ei As Integer
        ei = rcp_class.set()
        OutLog(" rcp_class.set() ei=" & ei.ToString())

        disp_rcp_class()

    End Sub

    Private Sub btnGetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetInfo.Click
        Dim ei As Integer
        If cbId.SelectedIndex < 0 Then Return
        ' A negative ei means nothing is shown. Otherwise rcp_class now holds the fetched recipe,
        ' and disp_rcp_class displays it.
        ei = rcp_class.get(id_list(cbId.SelectedIndex))
        OutLog(" rcp_class.get() ei=" & ei.ToString())
        If ei < 0 Then
        Else
            disp_rcp_class()
        End If
    End Sub

    Private Sub btnDelIno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelIno.Click
        Dim ei As Integer
        If cbId.SelectedIndex < 0 Then Return
        ei = rcp_class.delete(id_list(cbId.SelectedIndex))
        OutLog(" rcp_class.delete() ei=" & ei.ToString())

        ' Reloads so the deleted ID disappears and the selection returns to the first entry.
        setup_list()

    End Sub

    Private Sub btnSetState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetState.Click
        ' The index of cbState is written directly as the state number.
        rcp_class.state = Convert.ToInt32(cbState.SelectedIndex)
    End Sub


    Private Sub btnGetState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetState.Click

        Dim state As Integer
        state = rcp_class.state

        OutLog(" rcpid = " & cbId.Text & " state = " & state.ToString())

    End Sub

#Region " S15Fx "
    ''' <summary>
    ''' Holds the response object passed to the request; the callback receives it ByRef and disposes
    ''' it.
    ''' </summary>
    Private errinfo3 As RecipeResponse

    ''' <summary>
    ''' Kept in a Shared field so every form reuses one delegate instance and it stays referenced
    ''' while requests are pending.
    ''' </summary>
    Private Shared cback_s15f3 As PrilavelCallback.callback_s15f3 = New PrilavelCallback.callback_s15f3(AddressOf callback_S15F3)

    Private Sub btnS15F3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS15F3.Click
        Dim send_info As New PrilavelS15F3Send(eqid)
        Dim ei As Integer

        ' The combo index is sent as is, so -1 goes out when nothing is selected.
        Dim rmnscmd As Integer = cbS15F3.SelectedIndex
        errinfo3 = New RecipeResponse(0)
        ' Uses cbId.Text, which can be typed text rather than a list entry. ei is only the
        ' immediate send result; the reply comes through callback_S15F3.
        ei = send_info.send_S15F3(cbId.Text, rmnscmd, errinfo3, cback_s15f3, 1503)

        OutLog(" send_info.send_s15f3() ei = " + ei.ToString())
        OutLog(" rcpid = " + send_info.rcpid)

    End Sub
    ''' <summary>
    ''' The callback is Shared and cannot touch the form. It passes 4 to disp_DshS15Rsp; the F5, F7,
    ''' F9 and F13 callbacks pass 6, 8, 10 and 14.
    ''' </summary>
    Private Shared Function callback_S15F3(ByVal eqid As Integer, ByVal end_status As Integer, _
                                            ByRef errinfo As RecipeResponse, _
                                            ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S15F3 Callback() end_status = " + end_status.ToString() + vbLf)
        If end_status = 0 Then
            disp_rcp_info.disp_DshS15Rsp(4, errinfo)
        End If
        errinfo.Dispose()

        Return 0
    End Function

    Private errinfo5 As RecipeResponse

    Private Shared cback_s15f5 As PrilavelCallback.callback_s15f5 = New PrilavelCallback.callback_s15f5(AddressOf callback_S15F5)
    Private Sub btnS15F5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS15F5.Click
        Dim send_info As New PrilavelS15F5Send(eqid)
        Dim ei As Integer
        Dim new_rcpid As String
        Dim cur_rcpid As String
        cur_rcpid = cbId.Text
        ' Only the new ID is trimmed; the current ID is sent exactly as shown in the combo.
        new_rcpid = txtNewRcp.Text.Trim()

        errinfo5 = New RecipeResponse(0)
        ei = send_info.send_S15F5(cur_rcpid, new_rcpid, errinfo5, cback_s15f5, 1505)

        OutLog(" send_info.send_S15F5 ei = " + ei.ToString())
        OutLog(" rcpid = " + send_info.rcpid)

    End Sub
    Private Shared Function callback_S15F5(ByVal eqid As Integer, ByVal end_status As Integer, _
                                            ByRef errinfo As RecipeResponse, _
                                            ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S15F5 Callback() end_status = " + end_status.ToString() + vbLf)
        If end_status = 0 Then
            disp_rcp_info.disp_DshS15Rsp(6, errinfo)
        End If
        errinfo.Dispose()

        Return 0
    End Function


    Private errinfo7 As RecipeResponse

    Private Shared cback_s15f7 As PrilavelCallback.callback_s15f7 = New PrilavelCallback.callback_s15f7(AddressOf callback_S15F7)
    Private Sub btnS15F7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS15F7.Click
        Dim send_info As New PrilavelS15F7Send(eqid)
        Dim ei As Integer
        Dim cur_rcpid As String
        cur_rcpid = cbId.Text

        errinfo7 = New RecipeResponse(0)
        ei = send_info.send_S15F7(cur_rcpid, errinfo7, cback_s15f7, 1507)

        OutLog(" send_info.send_S15F7() ei = " + ei.ToString())
        OutLog(" rcpid = " + cur_rcpid)
    End Sub
    Private Shared Function callback_S15F7(ByVal eqid As Integer, ByVal end_status As Integer, _
                                            ByRef errinfo As RecipeResponse, _
                                            ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info.send_S15F7 Callback() end_status = " + end_status.ToString() + vbLf)
        If end_status = 0 Then
            disp_rcp_info.disp_DshS15Rsp(8, errinfo)
            ' rmspace is logged only for a successful reply, after the general display.
            DshLog.log(" rmspace = " & errinfo.rmspace.ToString())
        End If
        errinfo.Dispose()

        Return 0
    End Function
    Private errinfo9 As RecipeResponse

    Private Shared cback_s15f9 As PrilavelCallback.callback_s15f9 = New PrilavelCallback.callback_s15f9(AddressOf callback_S15F9)
    Private Sub btnS15F9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS15F9.Click
        Dim send_info As New PrilavelS15F9Send(eqid)
        Dim ei As Integer
        Dim cur_rcpid As String
        cur_rcpid = cbId.Text

        errinfo9 = New RecipeResponse(0)
        ei = send_info.send_S15F9(cur_rcpid, errinfo9, cback_s15f9, 1509)

        OutLog(" send_info.send_S15F9() ei = " + ei.ToString())
        OutLog(" rcpid = " + cur_rcpid)
    End Sub
    Private Shared Function callback_S15F9(ByVal eqid As Integer, ByVal end_status As Integer, _
                                            ByRef errinfo As RecipeResponse, _
                                            ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info.send_S15F9 Callback() end_status = " + end_status.ToString() + vbLf)
        DshLog.log(" upara = " + upara.ToString() + vbLf)
        If end_status = 0 Then
            disp_rcp_info.disp_DshS15Rsp(10, errinfo)
            ' As in callback_S15F7, rmspace is read only when end_status is 0.
            DshLog.log(" rmspace = " & errinfo.rmspace.ToString())
        End If
        errinfo.Dispose()

        Return 0
    End Function
    Private errinfo13 As RecipeResponse

    Private Shared cback_s15f13 As PrilavelCallback.callback_s15f13 = New PrilavelCallback.callback_s15f13(AddressOf callback_S15F13)

    Private Sub btnS15F13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS15F13.Click
        ' This local DshRecipe hides the field, so fetching cbId.Text's recipe here leaves the
        ' form's rcp_class unchanged.
        Dim rcp_class As New DshRecipe(eqid, cbId.Text)
        Dim ei As Integer
        ei = rcp_class.get()
        ' A negative ei from get() stops the send before the button is disabled.
        If ei < 0 Then
            OutLog(" !! rcp " + cbId.Text + " information not got")
            Return
        End If

        ' Disabled so only one S15F13 request is outstanding. It is re-enabled below if the send
        ' fails at once, or otherwise by callback_S15F13.
        btnS15F13.Enabled = False

        ' The fetched recipe object is passed to the send object, so the request carries that
        ' recipe's contents.
        Dim send_info As New PrilavelS15F13Send(eqid, 0, rcp_class)
        errinfo13 = New RecipeResponse(0)
        ei = send_info.send_s15f13(errinfo13, cback_s15f13, 1513)

        OutLog(" send_info.send_s15f13() ei = " + ei.ToString())

        If ei < 0 Then
            btnS15F13.Enabled = True
            OutLog(" ! ﾚｼﾋﾟ情報が得られませんでした。")
        End If

    End Sub
    Private Shared Function callback_S15F13(ByVal eqid As Integer, ByVal end_status As Integer, _
                                            ByRef errinfo As RecipeResponse, _
                                            ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S15F13 Callback() end_status = " + end_status.ToString() + vbLf)
        DshLog.log(" upara = " + upara.ToString() + vbLf)
        If end_status = 0 Then
            disp_rcp_info.disp_DshS15Rsp(14, errinfo)
        End If
        ' This callback is Shared and has no Me, so it reaches the form through formid.fRCP(eqid),
        ' the slot that FormClosing sets to Nothing. It re-enables the button of an open form on
        ' every reply, whatever end_status is.
        Dim f As formRCP = formid.fRCP(eqid)
        If f IsNot Nothing Then f.btnS15F13.Enabled = True
        errinfo.Dispose()

        Return 0
    End Function

    Private errinfo17 As RecipeSectionResponse


    Private Shared cback_s15f17 As PrilavelCallback.callback_s15f17 = New PrilavelCallback.callback_s15f17(AddressOf callback_S15F17)
    Private Sub btnS15F17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS15F17.Click
        Dim send_info As New PrilavelS15F17Send(eqid)
        Dim ei As Integer
        Dim cur_rcpid As String
        cur_rcpid = cbId.Text
        ' Text that is not a base-10 integer or does not fit in Int32, for example "", "1a" or
        ' "99999999999", sends nothing.
        Dim rcpseccode As Integer
        ' Integer.TryParse leaves rcpseccode at 0 on failure, but the Return stops the send before
        ' it is used.
        If Not Integer.TryParse(txtSecCode.Text, rcpseccode) Then
            OutLog(" !! rcpseccode = " + txtSecCode.Text)
            Return
        End If

        ' Unlike the RecipeResponse fields, this response type is created without an argument.
        errinfo17 = New RecipeSectionResponse()

        ei = send_info.send_S15F17(cur_rcpid, rcpseccode, errinfo17, cback_s15f17, 1517)
        OutLog(" send_info.send_S15F17() ei = " + ei.ToString())
        OutLog(" rcpid = " + cur_rcpid)
    End Sub
    Private Shared Function callback_S15F17(ByVal eqid As Integer, ByVal end_status As Integer, _
                                            ByRef errinfo As RecipeSectionResponse, _
                                            ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info.send_S15F17() end_status = " + end_status.ToString() + vbLf)
        If end_status = 0 Then
            ' S15F18 replies use their own display routine, not disp_DshS15Rsp.
            disp_rcp_info.disp_DshRcpS15F18Rsp(errinfo)
        End If
        errinfo.Dispose()
        Return 0
    End Function


#End Region

    ''' <summary>
    ''' Copies the body text and two attribute name/value pairs from the text boxes into rcp_class;
    ''' it returns 0 in every path.
    ''' </summary>
    Private Function set_rcpinfo() As Integer
        rcp_class.rcpbody = txtRcpBody.Text
        rcp_class.add_attr(txtParaN1.Text, txtParaV1.Text)
        rcp_class.add_attr(txtParaN2.Text, txtParaV2.Text)

        Return 0
    End Function

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Reloads the ID list and resets the selection to the first entry.
        setup_list()
    End Sub

End Class
