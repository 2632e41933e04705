' Edits and sends control jobs for the one equipment number held in eqid. setup_list fills the id
' combo boxes from the library's control job, carrier, process job and CE lists. setup_cj_info
' copies the controls into obj_info, which the Set, Get, Delete and state buttons then work on.
' The S14F9, S14F11 and S16F27 buttons send messages, and their replies come back through Shared
' callbacks. Those callbacks reach the form through formid.fCJ(eqid), which FormClosing sets to
' Nothing. obj_info must exist before setup_list runs, so Load creates it first.
Imports ObdeLia
Imports DshDgvLib

Public Partial Class formCJ
    Inherits Form

    ''' <summary>
    ''' Must be set before the form loads; it picks the equipment for every library object made here
    ''' and is the key into formid.fCJ.
    ''' </summary>
    Public eqid As Integer

    ''' <summary>
    ''' Main form, taken from formid.fm in Load; its position, ck_equip() and btnCj are used here.
    ''' </summary>
    Private fm As formMain

    ''' <summary>
    ''' VB array bounds are upper indexes, so each (MAX_ID - 1) array holds 256 slots; MAX_ID is
    ''' also the limit passed to every get_id_list call.
    ''' </summary>
    Private Const MAX_ID As Integer = 256
    ''' <summary>
    ''' Count of valid entries in id_list and name_list from the last get_id_list; cbId item i
    ''' corresponds to id_list(i).
    ''' </summary>
    Private id_count As Integer
    Private id_list(MAX_ID - 1) As String
    Private name_list(MAX_ID - 1) As String
    ''' <summary>
    ''' Carrier ids, loaded once in setup_list and reused by four combo boxes.
    ''' </summary>
    Private carid_count As Integer
    Private carid_list(MAX_ID - 1) As String
    Private carname_list(MAX_ID - 1) As String
    ''' <summary>
    ''' Process job ids, reused by three combo boxes.
    ''' </summary>
    Private prjid_count As Integer
    Private prjid_list(MAX_ID - 1) As String
    Private prjname_list(MAX_ID - 1) As String
    ''' <summary>
    ''' CE ids are numeric; cbCeid shows cename_list, and setup_cj_info maps the selected index back
    ''' into ceid_list, so both arrays must keep the same order.
    ''' </summary>
    Private ceid_count As Integer
    Private ceid_list(MAX_ID - 1) As UInteger
    Private cename_list(MAX_ID - 1) As String

    ''' <summary>
    ''' Control job being edited; created in Load and reused by Set, Get, Delete and the state
    ''' buttons.
    ''' </summary>
    Private obj_info As ControlJob

    ''' <summary>
    ''' Each is replaced with a new object just before its send; the matching callback disposes the
    ''' object it receives.
    ''' </summary>
    Private errinfo9 As New ControlJobResponse()
    Private errinfo11 As New ControlJobResponse()
    Private erinfo27 As New DshS16F27Rsp()

    ''' <summary>
    ''' Shared delegates handed to the send calls; the library invokes them after the click handler
    ''' has returned.
    ''' </summary>
    Private Shared cback_s14f9 As New PrilavelCallback.callback_s14f9(AddressOf callback_S14F9)
    Private Shared cback_s14f11 As New PrilavelCallback.callback_s14f11(AddressOf callback_S14F11)
    Private Shared cback_s16f27 As New PrilavelCallback.callback_s16f27(AddressOf callback_S16F27)

    Public Sub New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Docks the form at the top of the screen, right of the main form. When fm.ck_equip() is True
    ''' it disables the send controls. It then fills the lists, creating obj_info first because
    ''' setup_list reads from it.
    ''' </summary>
    Private Sub formCJ_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        fm = formid.fm
        Top = 0

        ' For example, a main form at Left 100 and Width 800 puts this form at Left 900.
        Left = fm.Left + fm.Width

        If fm.ck_equip() Then
            btnS14F9.Enabled = False
            btnS14F11.Enabled = False
            gbS16F27.Enabled = False
        End If

        obj_info = New ControlJob(eqid)
        setup_list()

        setup_state_list()
        setup_cj_cmd_list()

    End Sub

    ''' <summary>
    ''' Clearing the entry makes later callbacks find Nothing and skip their UI update.
    ''' </summary>
    Private Sub formCJ_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        formid.fCJ(eqid) = Nothing
        fm.btnCj.Enabled = True
    End Sub

    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuit.Click
        Close()
    End Sub
    ''' <summary>
    ''' Adds vbLf to every message, so OutLog("") writes an empty line.
    ''' </summary>
    Private Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    Private Sub disp_obj_info()
        disp_cj_info.disp_DshCj(eqid, obj_info)

        OutLog("")
    End Sub

    ''' <summary>
    ''' Rebuilds every id combo box. Each box is cleared and shows "----"; when its count is above
    ''' zero the first item is selected, replacing that text. With no entries SelectedIndex stays
    ''' -1, which the Get and Delete handlers check. cbCeid gets no placeholder and lists names, not
    ''' ids.
    ''' </summary>
    Private Sub setup_list()
        Dim i As Integer
        Dim car_info As DshCar
        Dim ce_info As DshCE
        Dim prj As DshPrj

        id_count = obj_info.get_id_list(id_list, name_list, MAX_ID)
        cbId.Items.Clear()
        cbId.Text = "----"
        If id_count > 0 Then
            For i = 0 To id_count - 1
                cbId.Items.Add(id_list(i))
            Next
            cbId.SelectedIndex = 0
        End If

        car_info = New DshCar(eqid)
        carid_count = car_info.get_id_list(carid_list, carname_list, MAX_ID)
        cbCaridInput.Items.Clear()
        cbCaridInput.Text = "----"
        If carid_count > 0 Then
            For i = 0 To carid_count - 1
                cbCaridInput.Items.Add(carid_list(i))
            Next
            cbCaridInput.SelectedIndex = 0
        End If

        cbCaridStatus.Items.Clear()
        cbCaridStatus.Text = "----"
        If carid_count > 0 Then
            For i = 0 To carid_count - 1
                cbCaridStatus.Items.Add(carid_list(i))
            Next
            cbCaridStatus.SelectedIndex = 0
        End If

        cbCaridSrc.Items.Clear()
        cbCaridSrc.Text = "----"
        If carid_count > 0 Then
            For i = 0 To carid_count - 1
                cbCaridSrc.Items.Add(carid_list(i))
            Next
            cbCaridSrc.SelectedIndex = 0
        End If

        cbCaridDst.Items.Clear()
        cbCaridDst.Text = "----"
        If carid_count > 0 Then
            For i = 0 To carid_count - 1
                cbCaridDst.Items.Add(carid_list(i))
            Next
            cbCaridDst.SelectedIndex = 0
        End If

        prj = New DshPrj(eqid)
        prjid_count = prj.get_id_list(prjid_list, prjname_list, MAX_ID)
        cbPrjidCurrent.Items.Clear()
        cbPrjidCurrent.Text = "----"
        If prjid_count > 0 Then
            For i = 0 To prjid_count - 1
                cbPrjidCurrent.Items.Add(prjid_list(i))
            Next
            cbPrjidCurrent.SelectedIndex = 0
        End If

        cbPrjidProc.Items.Clear()
        cbPrjidProc.Text = "----"
        If prjid_count > 0 Then
            For i = 0 To prjid_count - 1
                cbPrjidProc.Items.Add(prjid_list(i))
            Next
            cbPrjidProc.SelectedIndex = 0
        End If

        cbPrjidState.Items.Clear()
        cbPrjidState.Text = "----"
        If prjid_count > 0 Then
            For i = 0 To prjid_count - 1
                cbPrjidState.Items.Add(prjid_list(i))
            Next
            cbPrjidState.SelectedIndex = 0
        End If

        ' The CE list is read through a DshCE made with 0UI as its second argument.
        ce_info = New DshCE(eqid, 0UI)
        ceid_count = ce_info.get_id_list(ceid_list, cename_list, MAX_ID)
        cbCeid.Items.Clear()
        If ceid_count > 0 Then
            For i = 0 To ceid_count - 1
                cbCeid.Items.Add(cename_list(i))
            Next
            cbCeid.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Asks for a CJID with "CJID001" as the default and acts only when DlgBox returns 0. After
    ''' alloc_id it reloads the lists and selects the new id. If the id is not found, the first item
    ''' stays selected.
    ''' </summary>
    Private Sub btnAlloc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAlloc.Click
        Dim str As String = ""
        Dim ei As Integer
        ei = dlg_id.DlgBox("Allocate CJID ", "AllocateするCJIDを入力してください。", "CJID001", str)
        If ei = 0 Then
            obj_info.alloc_id(str)
            OutLog(" obj_info.alloc_id() ei = " + ei.ToString())
            setup_list()
            Dim i As Integer
            For i = 0 To id_count - 1
                If id_list(i) = str Then
                    cbId.SelectedIndex = i
                    Return
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Logs each id with its index padded by DshLib.LeftPad to width 3, then refreshes the combo
    ''' boxes, which reads the list again.
    ''' </summary>
    Private Sub btnGetList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetList.Click
        id_count = obj_info.get_id_list(id_list, name_list, MAX_ID)
        OutLog(" GetList() id_count = " + id_count.ToString())
        Dim i As Integer
        For i = 0 To id_count - 1
            OutLog(" " + DshLib.LeftPad(i.ToString(), 3) + ". = " + id_list(i) + vbLf)
        Next

        setup_list()
    End Sub

    ''' <summary>
    ''' setup_cj_info returns 0 on every shown path; a nonzero result would skip obj_info.set() and
    ''' the display.
    ''' </summary>
    Private Sub btnSetInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetInfo.Click
        Dim ei As Integer

        ei = setup_cj_info()
        If ei <> 0 Then Return

        ei = obj_info.set()
        OutLog(" obj_info.set() ei=" + ei.ToString())

        disp_obj_info()
    End Sub

    ''' <summary>
    ''' Reads the 設定情報 controls into obj_info: the selected CJID, objspec, objtype and one entry
    ''' for each attribute.
    ''' </summary>
    Private Function setup_cj_info() As Integer
        ' Takes the combo box text, so a typed id that is not in the list is used as is.
        obj_info.id = cbId.Text
        obj_info.objspec = txtObjspec.Text
        obj_info.objtype = txtObjtype.Text

        ' Adds ten attributes in a fixed order; attr_count comes from list.Count, so it matches
        ' attr_list.
        Dim list As New List(Of DshCjAttrInfo)
        Dim a As DshCjAttrInfo

        a = add_attr(list, DshCjAttr.carr_id_list, "CarrierInputSpec")
        a.text_list = New DshTextList()
        a.text_list.add(cbCaridInput.Text)

        a = add_attr(list, DshCjAttr.slot_list, "CurrentPRJob")
        a.text_list = New DshTextList()
        a.text_list.add(cbPrjidCurrent.Text)

        a = add_attr(list, DshCjAttr.process_program_id, "DataCollectionPlan")
        a.str_data = txtCollect.Text

        a = add_attr(list, DshCjAttr.material_out_status, "MtrlOutByStatus")
        Dim mstat As New DshMaterialOutStatus()
        mstat.status = cbMtrlStatus.SelectedIndex
        mstat.car_slot.carid = cbCaridStatus.Text
        ' Every list attribute here holds one element, and its count field is set to 1 to match.
        a.mtrl_out_status = New DshMaterialOutStatus() {mstat}
        a.status_count = 1

        a = add_attr(list, DshCjAttr.material_out_spec, "MtrlOutSpec")
        Dim mspec As New DshMaterialOutSpec()
        mspec.src_car_slot.carid = cbCaridSrc.Text
        mspec.dst_car_slot.carid = cbCaridDst.Text
        a.mtrl_out_spec = New DshMaterialOutSpec() {mspec}
        a.spec_count = 1

        a = add_attr(list, DshCjAttr.pause_event, "PauseEvent")
        a.pause_event = New DshPauseEvent()
        ' With no CEs SelectedIndex is -1; the pause event is then left with no ceid list and no
        ' count.
        If cbCeid.SelectedIndex >= 0 Then
            a.pause_event.ceid_list = New UInteger() {ceid_list(cbCeid.SelectedIndex)}
            a.pause_event.count = 1
        End If

        a = add_attr(list, DshCjAttr.proc_control_spec, "ProcessingCtrlSpec")
        Dim pspec As New DshProcControlSpec()
        pspec.prjobid = cbPrjidProc.Text
        pspec.control_rule_list.control_list = New DshObjPara() {New DshObjPara(txtControlName.Text, txtControlVal.Text)}
        pspec.control_rule_list.count = 1
        Dim orule As New DshStatusPara()
        orule.status = cbOutputStatus.SelectedIndex
        ' The output value goes to the library as an ANSI copy in COM task memory. size is the
        ' .NET string length, so "OK" gives size 2.
        orule.format = DshLib.TDATA_ASCII
        orule.size = txtOutputVal.Text.Length
        orule.value = Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(txtOutputVal.Text)
        pspec.output_rule_list.output_list = New DshStatusPara() {orule}
        pspec.output_rule_list.count = 1
        a.proc_control_spec = New DshProcControlSpec() {pspec}
        a.proc_count = 1

        a = add_attr(list, DshCjAttr.ordered_mgmt_flag, "ProcessOrderMgmt")
        ' Stores the combo index: 0 "---", 1 ARRIVAL (the default), 2 and 3 for the rest.
        a.num_data = cbOrderMgmt.SelectedIndex

        a = add_attr(list, DshCjAttr.prj_state_list, "PRJobStatusList")
        a.prj_state_list = New DshPrjStateList()
        a.prj_state_list.prj_list = New String() {cbPrjidState.Text}
        a.prj_state_list.state_list = New Integer() {cbPrjState.SelectedIndex}
        a.prj_state_list.count = 1

        a = add_attr(list, DshCjAttr.start_method_flag, "StartMethod")
        ' 0 for FALSE, 1 for TRUE.
        a.num_data = cbJobStart.SelectedIndex

        obj_info.attr_list = list.ToArray()
        obj_info.attr_count = list.Count
        Return 0
    End Function

    ''' <summary>
    ''' Creates an attribute entry with its index and name, appends it to list and returns it so the
    ''' caller can fill in its data.
    ''' </summary>
    Private Shared Function add_attr(ByVal list As List(Of DshCjAttrInfo), ByVal index As DshCjAttr, ByVal attrid As String) As DshCjAttrInfo
        Dim a As New DshCjAttrInfo()
        a.attr_index = index
        a.attrid = attrid
        list.Add(a)
        Return a
    End Function

    ''' <summary>
    ''' Looks up the stored id by selected index rather than by text; a negative result stops before
    ''' the display.
    ''' </summary>
    Private Sub btnGetInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetInfo.Click
        Dim ei As Integer

        If cbId.SelectedIndex < 0 Then Return
        ei = obj_info.get(id_list(cbId.SelectedIndex))
        OutLog(" obj_info.get() ei=" + ei.ToString())

        If ei < 0 Then Return

        disp_obj_info()
    End Sub

    ''' <summary>
    ''' Deletes the selected id, then reloads all lists so cbId drops it.
    ''' </summary>
    Private Sub btnDelIno_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelIno.Click
        Dim ei As Integer

        If cbId.SelectedIndex < 0 Then Return
        ei = obj_info.delete(id_list(cbId.SelectedIndex))
        OutLog(" obj_info.delete() ei=" + ei.ToString())

        setup_list()
    End Sub

    ''' <summary>
    ''' The index is the state value: Queued 0, Selected 1, WaitingForHost 2, Executing 3, Paused 4,
    ''' Completed 5.
    ''' </summary>
    Private Sub btnSetState_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetState.Click
        obj_info.state = Convert.ToInt32(cbState.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Reads the state property back from obj_info and logs it with the text in cbId.
    ''' </summary>
    Private Sub btnGetState_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetState.Click
        Dim state As Integer
        state = obj_info.state
        OutLog(" prjid = " + cbId.Text + " state = " + state.ToString)
    End Sub

    ''' <summary>
    ''' The 0–9 status boxes list their own index as text, so SelectedIndex equals the value shown.
    ''' </summary>
    Private Sub setup_state_list()
        Dim i As Integer
        cbState.Items.Clear()
        cbState.Items.Add("Queued")
        cbState.Items.Add("Selected")
        cbState.Items.Add("WaitingForHost")
        cbState.Items.Add("Executing")
        cbState.Items.Add("Paused")
        cbState.Items.Add("Completed")
        cbState.SelectedIndex = 0

        cbMtrlStatus.Items.Clear()
        For i = 0 To 9
            cbMtrlStatus.Items.Add(i.ToString)
        Next
        cbMtrlStatus.SelectedIndex = 0

        cbOutputStatus.Items.Clear()
        For i = 0 To 9
            cbOutputStatus.Items.Add(i.ToString)
        Next
        cbOutputStatus.SelectedIndex = 0

        cbPrjState.Items.Clear()
        For i = 0 To 9
            cbPrjState.Items.Add(i.ToString)
        Next
        cbPrjState.SelectedIndex = 0

        cbOrderMgmt.Items.Clear()
        cbOrderMgmt.Items.Add("---")
        cbOrderMgmt.Items.Add("ARRIVAL")
        cbOrderMgmt.Items.Add("OPTOIMIZE")
        cbOrderMgmt.Items.Add("LIST")
        cbOrderMgmt.SelectedIndex = 1

        cbJobStart.Items.Clear()
        cbJobStart.Items.Add("FALSE")
        cbJobStart.Items.Add("TRUE")
        cbJobStart.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' cbCount chooses 0 or 1 parameters for S16F27; the name and value boxes get default text.
    ''' </summary>
    Private Sub setup_cj_cmd_list()
        cbCjCmd.Items.Clear()
        cbCjCmd.Items.Add("CjStart")
        cbCjCmd.Items.Add("CjPause")
        cbCjCmd.Items.Add("CjResume")
        cbCjCmd.Items.Add("CjCancel")
        cbCjCmd.Items.Add("CjDeselect")
        cbCjCmd.Items.Add("CjStop")
        cbCjCmd.Items.Add("CjAbort")
        cbCjCmd.Items.Add("CJHOQ")
        cbCjCmd.SelectedIndex = 0

        cbCount.Items.Clear()
        cbCount.Items.Add("0")
        cbCount.Items.Add("1")
        cbCount.SelectedIndex = 0

        txtParaname.Text = "S14F27Para"
        txtParaval.Text = "123456"

    End Sub

    ''' <summary>
    ''' Loads a new ControlJob by the typed id. The button stays disabled from the send until the
    ''' callback runs, or until the send returns a negative code. 1409UI comes back as upara in the
    ''' callback.
    ''' </summary>
    Private Sub btnS14F9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS14F9.Click
        Dim cjid As String

        cjid = cbId.Text

        Dim cj As New ControlJob(eqid)
        If cj.get(cjid) < 0 Then
            OutLog(" ?? id not found")
        Else
            btnS14F9.Enabled = False

            Dim send_info As New PrilavelS14F9Send(eqid, cj)
            Dim ei As Integer
            errinfo9 = New ControlJobResponse()
            ei = send_info.send_S14F9(errinfo9, cback_s14f9, 1409UI)
            OutLog(" send_info.send_S14F9() ei = " + ei.ToString())
            If ei < 0 Then
                btnS14F9.Enabled = True
                OutLog(" ! CJ情報が送信できませんでした。")
            Else
                OutLog(" cjid = " + cj.cjid)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Logs the status and upara, and on status 0 shows the reply with 10 as the first argument.
    ''' Being Shared, it finds the form through formid.fCJ. It re-enables the button with
    ''' BeginInvoke so the change runs on the form's thread. It disposes errinfo on every path.
    ''' </summary>
    Private Shared Function callback_S14F9(ByVal eqid As Integer, ByVal end_status As Integer, ByRef errinfo As ControlJobResponse, ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S14F9 Callback() end_status = " + end_status.ToString() + vbLf)
        DshLog.log(" upara = " + upara.ToString() + vbLf)
        If end_status = 0 Then
            disp_cj_info.disp_DshS14Rsp(10, errinfo)
        End If

        Dim f As formCJ = formid.fCJ(eqid)
        If f IsNot Nothing AndAlso f.IsHandleCreated Then
            f.BeginInvoke(New MethodInvoker(Sub() f.btnS14F9.Enabled = True))
        End If

        errinfo.Dispose()

        Return 0
    End Function

    ''' <summary>
    ''' Loads the job like S14F9 but leaves the button enabled; 14011UI comes back as upara.
    ''' </summary>
    Private Sub btnS14F11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS14F11.Click
        Dim cjid As String

        cjid = cbId.Text

        Dim cj As New ControlJob(eqid, cjid)
        If cj.get(cjid) < 0 Then
            OutLog(" ?? id not found")
            Return
        End If

        Dim send_info As New PrilavelS14F11Send(eqid, cj)
        Dim ei As Integer
        errinfo11 = New ControlJobResponse()
        ei = send_info.send_s14f11(errinfo11, cback_s14f11, 14011UI)
        OutLog(" send_info.send_s14f11() ei = " + ei.ToString())
        If ei < 0 Then
            OutLog(" ! CJ情報が得られませんでした。")
            Return
        End If

        OutLog(" cjid = " + cj.cjid)
    End Sub

    ''' <summary>
    ''' Same as the S14F9 callback, with 12 as the first argument, and no form access.
    ''' </summary>
    Private Shared Function callback_S14F11(ByVal eqid As Integer, ByVal end_status As Integer, ByRef errinfo As ControlJobResponse, ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S14F11 Callback() end_status = " + end_status.ToString() + vbLf)
        DshLog.log(" upara = " + upara.ToString() + vbLf)
        If end_status = 0 Then
            disp_cj_info.disp_DshS14Rsp(12, errinfo)
        End If

        errinfo.Dispose()

        Return 0
    End Function

    ''' <summary>
    ''' Does nothing when no control job ids were loaded. The command is cbCjCmd's index, from 0 for
    ''' CjStart to 7 for CJHOQ. One count selects the overload that carries the parameter name and
    ''' value.
    ''' </summary>
    Private Sub btnS16F27_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS16F27.Click
        Dim pcid As String
        Dim pcmd As Integer
        Dim ei As Integer

        If id_count = 0 Then
            Return
        End If

        Dim send_info As New PrilavelS16F27Send(eqid)
        Dim cmd_info As New PrilavelCjCmd()
        pcid = cbId.Text
        pcmd = cbCjCmd.SelectedIndex
        If cbCount.SelectedIndex = 0 Then
            cmd_info.set_cmd_info(pcid, pcmd)
        ElseIf cbCount.SelectedIndex > 0 Then
            cmd_info.set_cmd_info(pcid, pcmd, txtParaname.Text, txtParaval.Text)
        End If

        send_info.set_cmd_info(cmd_info)

        erinfo27 = New DshS16F27Rsp()
        ei = send_info.send_S16F27(erinfo27, cback_s16f27, 16027UI)
        OutLog("  send_info.send_S16F27() ei = " + ei.ToString())

        ' Both library objects are disposed once send_S16F27 has returned.
        send_info.Dispose()
        cmd_info.Dispose()

    End Sub

    ''' <summary>
    ''' Shows the reply only on status 0, and disposes it in every case.
    ''' </summary>
    Private Shared Function callback_S16F27(ByVal eqid As Integer, ByVal end_status As Integer, ByRef errinfo As DshS16F27Rsp, ByVal upara As UInteger) As Integer
        DshLog.log(" ! send_info send_S16F27 Callback() end_status = " + end_status.ToString() + vbLf)

        If end_status = 0 Then
            disp_cj_info.disp_DshS16F27Rsp(errinfo)
        End If
        errinfo.Dispose()

        Return 0
    End Function
End Class
