' Writes control job data, along with S14 and S16 reply and command structures, to DshLog as
' indented text, one OutLog call per line. disp_DshCj walks the attribute list and hands each
' attribute to the display method that matches its kind, so most per-attribute methods below are
' reached from it. Lists are walked by their stored count fields, not by array length, so each
' array must hold at least that many entries. The response and command dumps stand alone and are
' called directly.
Option Explicit On

Class disp_cj_info
    ''' <summary>
    ''' Appends a line feed so each call produces one log line; callers pass the text without it.
    ''' </summary>
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    '=======================================================
    Public Shared Sub disp_DshCj(ByVal eqid As Integer, ByRef info As ObdeLia.ControlJob)

        ' Prints the job header fields, then one line per attribute with its id and index,
        ' followed by the value chosen by the Select on attr_index; eqid is handed on only to the
        ' pause event dump.
        Dim x As Integer
        Dim count As Integer

        OutLog("----- DshCj - Control Job Class Information")
        OutLog(" objspec = " & info.objspec)
        OutLog(" objtype = " & info.objtype)
        OutLog(" objid = " & info.cjid)
        OutLog(" state = " & info.state.ToString())

        ' attr_count, not the length of attr_list, bounds the loop; with a count of zero only the
        ' header and the zero count are printed.
        count = info.attr_count
        OutLog(" attr_count = " & count.ToString())

        For x = 0 To count - 1
            OutLog(" " & x.ToString() & ". attrid = " & info.attr_list(x).attrid & " x=" & info.attr_list(x).attr_index.ToString())

            ' An index that matches no case still gets the id line above but no value line.
            Select Case (info.attr_list(x).attr_index)
                Case ObdeLia.DshCjAttr.ctrl_job_id
                    OutLog(" objid = " & info.attr_list(x).str_data)
                ' Carrier ids and slots are both text lists, so they share disp_DshTextList.
                Case ObdeLia.DshCjAttr.carr_id_list
                    disp_DshTextList(info.attr_list(x).text_list)
                Case ObdeLia.DshCjAttr.slot_list
                    disp_DshTextList(info.attr_list(x).text_list)
                Case ObdeLia.DshCjAttr.process_program_id
                    OutLog(" plan = " & info.attr_list(x).str_data)
                Case ObdeLia.DshCjAttr.material_out_status
                    disp_DshMaterialOutStatus(info.attr_list(x).status_count, info.attr_list(x).mtrl_out_status)
                Case ObdeLia.DshCjAttr.material_out_spec
                    disp_DshMaterialOutSpec(info.attr_list(x).spec_count, info.attr_list(x).mtrl_out_spec)
                Case ObdeLia.DshCjAttr.pause_event
                    disp_DshPauseEvent(eqid, info.attr_list(x).pause_event)
                Case ObdeLia.DshCjAttr.proc_control_spec
                    disp_DshProcControlSpec(info.attr_list(x).proc_count, info.attr_list(x).proc_control_spec)
                Case ObdeLia.DshCjAttr.ordered_mgmt_flag
                    OutLog(" order mgmt = " & info.attr_list(x).num_data.ToString())
                Case ObdeLia.DshCjAttr.start_method_flag
                    ' Only zero reads as False; any other value, for example 2, prints True.
                    If (info.attr_list(x).num_data = 0) Then
                        OutLog(" start method = False")
                    Else
                        OutLog(" start method = True")
                    End If
                Case ObdeLia.DshCjAttr.prj_state_list
                    disp_DshPrjStateList(info.attr_list(x).prj_state_list)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Prints each project job id next to its state; prj_list and state_list are read at the same
    ''' index, so both must hold count entries.
    ''' </summary>
    Public Shared Sub disp_DshPrjStateList(ByRef info As ObdeLia.DshPrjStateList)
        Dim x As Integer

        OutLog(" count = " & info.count.ToString())
        If (info.count > 0) Then
            For x = 0 To info.count - 1
                OutLog(" " & x.ToString() & ". prjid = " & info.prj_list(x))
                OutLog(" state = " & info.state_list(x).ToString())
            Next
        End If
    End Sub

    ''' <summary>
    ''' Prints each string in the text list with its zero-based position.
    ''' </summary>
    Public Shared Sub disp_DshTextList(ByRef info As ObdeLia.DshTextList)
        Dim x As Integer

        OutLog(" count = " & info.count.ToString())
        If (info.count > 0) Then
            For x = 0 To info.count - 1
                OutLog(" " & x.ToString() & ". " & info.text_list(x))
            Next
        End If
    End Sub

    Public Shared Sub disp_DshMaterialOutStatus(ByVal count As Integer, ByRef list() As ObdeLia.DshMaterialOutStatus)
        Dim x As Integer
        Dim y As Integer

        OutLog(" count = " & count.ToString())
        For x = 0 To count - 1
            OutLog(" " & x.ToString() & ". status = " & list(x).status.ToString())
            OutLog(" carid = " & list(x).car_slot.carid)
            OutLog(" slotcount = " & list(x).car_slot.slot_count.ToString())
            For y = 0 To list(x).car_slot.slot_count - 1
                OutLog(" " & y.ToString() & ". " & list(x).car_slot.slotid_list(y).ToString())
            Next
        Next
    End Sub

    ''' <summary>
    ''' Each spec prints its source carrier and slots, then its destination carrier and slots, with
    ''' each slot loop bounded by its own slot_count.
    ''' </summary>
    Public Shared Sub disp_DshMaterialOutSpec(ByVal count As Integer, ByRef list() As ObdeLia.DshMaterialOutSpec)
        Dim x As Integer
        Dim y As Integer

        OutLog(" count = " & count.ToString())
        For x = 0 To count - 1
            OutLog(" " & x.ToString() & ".")
            OutLog(" src carid = " & list(x).src_car_slot.carid)
            OutLog(" slotcount = " & list(x).src_car_slot.slot_count.ToString())
            For y = 0 To list(x).src_car_slot.slot_count - 1
                OutLog(" " & y.ToString() & ". " & list(x).src_car_slot.slotid_list(y).ToString())
            Next
            OutLog(" dst carid = " & list(x).dst_car_slot.carid)
            OutLog(" slotcount = " & list(x).dst_car_slot.slot_count.ToString())
            For y = 0 To list(x).dst_car_slot.slot_count - 1
                OutLog(" " & y.ToString() & ". " & list(x).dst_car_slot.slotid_list(y).ToString())
            Next
        Next
    End Sub

    ''' <summary>
    ''' For each event id, builds a DshCE from an equipment id and that event id only to print the
    ''' event name beside it.
    ''' </summary>
    Public Shared Sub disp_DshPauseEvent(ByVal eqid As Integer, ByRef info As ObdeLia.DshPauseEvent)
        Dim x As Integer

        OutLog(" count = " & info.count.ToString())

        If (info.count > 0) Then
            For x = 0 To info.count - 1
                Dim ce As New ObdeLia.DshCE(formid.fm.eqid, info.ceid_list(x))
                OutLog(" " & x.ToString() & ". " & info.ceid_list(x) & " " & ce.name)
            Next
        End If
    End Sub

    ''' <summary>
    ''' For each project job, prints the control rules as name and value, then the output rules as
    ''' material status and value; count2 is reused for both inner loops, so it is reloaded from
    ''' each list's own count before its loop.
    ''' </summary>
    Public Shared Sub disp_DshProcControlSpec(ByVal count As Integer, ByRef list() As ObdeLia.DshProcControlSpec)
        Dim x As Integer
        Dim y As Integer
        Dim count2 As Integer
        Dim pv As ObdeLia.DshObjPara
        Dim str As String
        Dim pv2 As ObdeLia.DshStatusPara
        Dim value2 As String

        OutLog(" count = " & count.ToString())
        If (count > 0) Then
            For x = 0 To count - 1
                OutLog(" " & x.ToString() & ". prjid = " & list(x).prjobid)

                'control rule list
                count2 = list(x).control_rule_list.count
                OutLog(" control rule count = " + count2.ToString())
                For y = 0 To count2 - 1
                    pv = list(x).control_rule_list.control_list(y)
                    OutLog(" " + y.ToString() + ". name = " + pv.name)
                    ' The value text comes from DshPtrToFmtDataString, given the rule's value,
                    ' format and size together.
                    str = ObdeLia.DshLib.DshPtrToFmtDataString(pv.value, pv.format, pv.size)
                    OutLog(" value = " + str)
                Next

                'output rule list
                count2 = list(x).output_rule_list.count
                OutLog(" output rule count = " + count2.ToString())
                For y = 0 To count2 - 1
                    pv2 = list(x).output_rule_list.output_list(y)
                    OutLog(" " & y.ToString() & ". material status = " & pv2.status.ToString())
                    value2 = ObdeLia.DshLib.DshPtrToFmtDataString(pv2.value, pv2.format, pv2.size)
                    OutLog(" value = " & value2)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' func is placed in the header after S14F, so func 10 prints S14F10; the error list follows
    ''' objack, and a blank line ends the block.
    ''' </summary>
    Public Shared Sub disp_DshS14Rsp(ByVal func As Integer, ByRef info As ObdeLia.ControlJobResponse)
        Dim x As Integer
        Dim count As Integer

        OutLog("----- Class DshS14Rsp - S14F" & func.ToString() & " -----")
        OutLog(" objack = " & info.objack.ToString())
        OutLog(" err_count = " & info.count.ToString())
        count = info.count
        If (count > 0) Then
            For x = 0 To count - 1
                OutLog(" " & x.ToString() & ". errcode = " & info.list(x).errcode.ToString())
                OutLog(" errtext = " & info.list(x).errtext)
            Next
        End If
        OutLog("")
    End Sub

    ''' <summary>
    ''' The parameter name and value print only when para_flag is set; otherwise just the job id and
    ''' command appear.
    ''' </summary>
    Public Shared Sub disp_DshCjCmd(ByRef info As ObdeLia.PrilavelCjCmd)
        OutLog("----- Class DshCjCmd - S16F27 Information")
        OutLog(" cjid = " & info.cjid)
        OutLog(" cmd = " & info.cmd.ToString())
        If (info.para_flag) Then
            OutLog(" cpname = " & Convert.ToString(info.obj_para.name))
            Dim str As String = ObdeLia.DshLib.DshPtrToFmtDataString(info.obj_para.value, info.obj_para.format, info.obj_para.size)
            OutLog(" cpval = " & str)
        End If
    End Sub

    ''' <summary>
    ''' acka 0 prints false and any other value prints true; err_flag decides between the error pair
    ''' and the no-error line.
    ''' </summary>
    Public Shared Sub disp_DshS16F27Rsp(ByRef info As ObdeLia.DshS16F27Rsp)
        OutLog("----- Class DshS16F27Rsp ------")

        If info.acka = 0 Then
            OutLog(" acka = false")
        Else
            OutLog(" acka = true")
        End If

        If info.err_flag Then
            OutLog(" errcode = " & info.errcode.ToString)
            OutLog(" errtext = " & info.errtext)
        Else
            OutLog(" (no error)")
        End If

        OutLog("")
    End Sub
End Class
