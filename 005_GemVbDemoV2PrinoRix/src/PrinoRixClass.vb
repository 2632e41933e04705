' Keeps three parallel lookup tables (numeric ids, string ids and names) in DshIdList, and
' provides shared helpers that write variable, trace, substrate and spool details to DshLog, plus
' two modal dialog wrappers. DshIdList links its arrays by position: get_id_by_name and
' get_name_by_id find an index in one array and read the entry at that index in another. Each
' display class sends every line through its own private OutLog, which adds a line feed. Values
' are turned into text by DshLib.DshPtrToFmtDataString, using the item's own format and size.
' disp_linked_var recurses through nested variable lists and indents each level.
Imports ObdeLia

''' <summary>
''' Holds three fixed-size arrays that are sized by the constructor or by init_list. Entries are
''' written by index and found again by linear search.
''' </summary>
Public Class DshIdList
#Region "------- Class Variable definition -------"
	Private id_count As Integer = 0
	Public id_list() As UInteger

	Private str_id_count As Integer = 0
	Public str_id_list() As String

	Private name_count As Integer = 0
	Public name_list() As String
#End Region

#Region "-------- Class Constructor / Destructor"
	''' <summary>
	''' Each count is stored even when it is zero or negative, but an array is allocated only for a
	''' positive count. Example: n1 = 3 gives id_list indices 0 to 2. With n1 = 0, id_list stays
	''' Nothing and search_id returns -1 at once, because i starts equal to id_count.
	''' </summary>
	Public Sub New(ByVal n1 As Integer, ByVal n2 As Integer, ByVal n3 As Integer)
		id_count = n1
		If n1 > 0 Then
			ReDim id_list(n1 - 1)
		End If

		str_id_count = n2
		If n2 > 0 Then
			ReDim str_id_list(n2 - 1)
		End If

		name_count = n3
		If n3 > 0 Then
			ReDim name_list(n3 - 1)
		End If
	End Sub

	Protected Overrides Sub Finalize()
	End Sub

#End Region

#Region "-------- Public Interface"
	''' <summary>
	''' Uses the same sizing rule as the constructor. ReDim without Preserve discards every earlier
	''' entry, so all ids and names must be set again after this call.
	''' </summary>
	Public Sub init_list(ByVal n1 As Integer, ByVal n2 As Integer, ByVal n3 As Integer)
		id_count = n1
		If (n1 > 0) Then
			ReDim id_list(n1 - 1)
			id_count = n1
		End If

		str_id_count = n2
		If (n2 > 0) Then
			ReDim str_id_list(n2 - 1)
			str_id_count = n2
		End If

		name_count = n3
		If (n3 > 0) Then
			ReDim name_list(n3 - 1)
		End If

	End Sub

	''' <summary>
	''' Every indexed getter and setter, including those for str_id_list and name_list, accepts only
	''' the range 0 to id_count - 1 tested here.
	''' </summary>
	Private Function ck_i(ByVal i As Integer) As Boolean
		If (i >= 0 AndAlso i < id_count) Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' An index outside the range is ignored silently. No exception is raised and the list is left
	''' unchanged.
	''' </summary>
	Public Sub set_id(ByVal i As Integer, ByVal id As UInteger)
		If (ck_i(i)) Then id_list(i) = id
	End Sub
	Public Sub set_id(ByVal i As Integer, ByVal id As String)
		If (ck_i(i)) Then str_id_list(i) = id
	End Sub

	''' <summary>
	''' Returns -1 when the index is outside the range, otherwise the stored id converted to
	''' Integer.
	''' </summary>
	Public Function get_id(ByVal i As Integer) As Integer
		If (ck_i(i) = False) Then
			Return -1
		Else
			Return CType(id_list(i), Integer)
		End If
	End Function

	''' <summary>
	''' Returns an empty string when the index is outside the range.
	''' </summary>
	Public Function get_str_id(ByVal i As Integer) As String
		Dim str(79) As Byte
		If (ck_i(i) = False) Then
			Return ""
		Else
			Return str_id_list(i)
		End If
	End Function

	''' <summary>
	''' Like set_id, does nothing when the index fails the range check.
	''' </summary>
	Public Sub set_name(ByVal i As Integer, ByVal id As String)
		If (ck_i(i)) Then name_list(i) = id
	End Sub

	Public Function get_name(ByVal i As Integer) As String
		If (ck_i(i) = False) Then
			Return ""
		Else
			Return name_list(i)
		End If
	End Function
#End Region

#Region "------ Search ID,Name -------"
	''' <summary>
	''' Scans from index 0 and returns the first match, so with duplicate ids the lowest index wins.
	''' Example: for id_list {5, 7, 7}, search_id(7) returns 1. Returns -1 when the id is absent.
	''' </summary>
	Public Function search_id(ByVal id As UInteger) As Integer
		Dim i As Integer = 0

		Do Until i = id_count
			If (id_list(i) = id) Then Return i
			i = i + 1
		Loop

		Return -1
	End Function

	''' <summary>
	''' Follows the same first-match rule and -1 result as search_id, bounded by str_id_count.
	''' </summary>
	Public Function search_str_id(ByVal id As String) As Integer
		Dim i As Integer = 0

		Do Until i = str_id_count
			If (str_id_list(i) = id) Then Return i
			i = i + 1
		Loop

		Return -1
	End Function

	''' <summary>
	''' Follows the same first-match rule and -1 result, bounded by name_count.
	''' </summary>
	Public Function search_name(ByVal name As String) As Integer
		Dim i As Integer = 0

		Do Until i = name_count
			If (name_list(i) = name) Then Return i
			i = i + 1
		Loop

		Return -1
	End Function

	''' <summary>
	''' Takes the name's position in name_list and reads id_list at that position, so both arrays
	''' must hold related entries at the same index. UInteger.MaxValue means the name was not found.
	''' </summary>
	Public Function get_id_by_name(ByVal name As String) As UInteger
		Dim i As Integer
		i = search_name(name)

		If (i <> -1) Then
			Return id_list(i)
		Else
			Return UInteger.MaxValue
		End If
	End Function

	''' <summary>
	''' The reverse lookup: takes the id's position in id_list and reads name_list at that position.
	''' Returns an empty string when the id is absent.
	''' </summary>
	Public Function get_name_by_id(ByVal id As UInteger) As String
		Dim i As Integer
		i = search_id(id)

		If (i <> -1) Then
			Return name_list(i)
		Else
			Return ""
		End If
	End Function

	Public Function get_id_count() As Integer
		Return id_count
	End Function
#End Region

End Class

Class disp_v_info

	Private Shared Sub OutLog(ByVal str As String)
		DshLog.log(str + vbLf)
	End Sub

    '--- dsp_DshEC()
#Region "--------- disp_DshEC ----------"
	''' <summary>
	''' Logs a header, then either the invalid marker followed by an early exit, or the name, the
	''' format name from HSMS.get_ic_name, the size, and the value, nominal, max and min, all
	''' decoded with info.format and info.size. For format 0 the linked ids in list_vcount and
	''' list_vid_list are expanded, starting at level 0.
	''' </summary>
	Public Shared Sub disp_DshEC(ByRef info As DshEC)
		Dim str As String

		OutLog("----- DshEC Class Information -----")
		If (info.valid = False) Then
			OutLog(" !! invalid")
			Exit Sub
		End If

		OutLog("    vname = " + info.name)
		OutLog("    fmt = " + HSMS.get_ic_name(info.format))
		OutLog("    size = " + info.size.ToString)
		str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size)
		OutLog("    value = " + str)

		str = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size)
		OutLog("    nominal " + str)

		str = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size)
		OutLog("    max = " + str)

		str = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size)
		OutLog("    min = " + str)
		OutLog("    units = " + info.units)
		OutLog("")

		If (info.format = 0) Then
			disp_linked_var(info.eqid, info.list_vcount, info.list_vid_list, 0)
		End If

	End Sub
#End Region

	'--- disp_DshSV()
#Region "--------- disp_DshSV ----------"
	''' <summary>
	''' Uses the same layout and format-0 expansion as disp_DshEC, applied to a DshSV.
	''' </summary>
	Public Shared Sub disp_DshSV(ByRef info As DshSV)
		Dim str As String

		OutLog("----- DshSV Class Information -----")
		If (info.valid = False) Then
			OutLog(" !! invalid")
			Exit Sub
		End If

		OutLog("    vname = " + info.name)
		OutLog("    fmt = " + HSMS.get_ic_name(info.format))
		OutLog("    size = " + info.size.ToString)
		str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size)
		OutLog("    value = " + str)

		str = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size)
		OutLog("    nominal " + str)

		str = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size)
		OutLog("    max = " + str)

		str = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size)
		OutLog("    min = " + str)
		OutLog("    units = " + info.units)
		OutLog("")

		If (info.format = 0) Then
			disp_linked_var(info.eqid, info.list_vcount, info.list_vid_list, 0)
		End If

	End Sub
#End Region

	'--- disp_DshV()
#Region "--------- disp_DshV ----------"
	''' <summary>
	''' Uses the same layout and format-0 expansion as disp_DshEC, applied to a DshV.
	''' </summary>
	Public Shared Sub disp_DshV(ByRef info As DshV)
		Dim str As String

		OutLog("----- DshV Class Information -----")
		If (info.valid = False) Then
			OutLog(" !! invalid")
			Exit Sub
		End If

		OutLog("    vname = " + info.name)
		OutLog("    fmt = " + HSMS.get_ic_name(info.format))
		OutLog("    size = " + info.size.ToString)
		str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size)
		OutLog("    value = " + str)

		str = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size)
		OutLog("    nominal " + str)

		str = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size)
		OutLog("    max = " + str)

		str = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size)
		OutLog("    min = " + str)
		OutLog("    units = " + info.units)
		OutLog("")

		If (info.format = 0) Then
			disp_linked_var(info.eqid, info.list_vcount, info.list_vid_list, 0)
		End If

	End Sub
#End Region

	'--- disp_DshDV()
#Region "--------- disp_DshDV ----------"
	''' <summary>
	''' Uses the same field layout as disp_DshEC but never expands linked variables, even when
	''' format is 0.
	''' </summary>
	Public Shared Sub disp_DshDV(ByRef info As DshDV)
		Dim str As String

		OutLog("----- DshDV Class Information -----")
		If (info.valid = False) Then
			OutLog(" !! invalid")
			Exit Sub
		End If

		OutLog("    vname = " + info.name)
		OutLog("    fmt = " + HSMS.get_ic_name(info.format))
		OutLog("    size = " + info.size.ToString)
		str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size)
		OutLog("    value = " + str)

		str = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size)
		OutLog("    nominal " + str)

		str = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size)
		OutLog("    max = " + str)

		str = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size)
		OutLog("    min = " + str)
		OutLog("    units = " + info.units)
		OutLog("")

	End Sub
#End Region

	'' ------------ Display DshV_ValueList --------------

	Public Shared Sub disp_DshV_ValueList(ByVal title As String, ByRef rsp_info As PrilavelV_ValueList)
		' For each entry, logs its position, vid, numeric format, size and decoded value. When
		' count is zero or less, only the title and count lines are written.
		Dim i As Integer
		Dim str As String

		OutLog(title)
		OutLog(" vid count = " + rsp_info.count.ToString())
		If (rsp_info.count > 0) Then

			For i = 0 To rsp_info.count - 1
				OutLog(" " + i.ToString + ". id = " + rsp_info.list(i).vid.ToString)
				OutLog(" format = " + rsp_info.list(i).format.ToString)
				OutLog("    size = " + rsp_info.list(i).size.ToString)

				str = DshLib.DshPtrToFmtDataString(rsp_info.list(i).value, rsp_info.list(i).format, rsp_info.list(i).size)
				OutLog(" v value= " + str)
			Next
		End If

	End Sub


	''' <summary>
	''' Logs one value record followed by a blank line. The format is shown as a number, not through
	''' HSMS.get_ic_name.
	''' </summary>
	Public Shared Sub disp_DshV_Value(ByRef info As PrilavelV_Value)
		Dim str As String

		OutLog("----- DshV_Value Class -----")
		OutLog(" id = " + info.vid.ToString)
		OutLog(" format = " + info.format.ToString)
		OutLog("    size = " + info.size.ToString)

		str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size)
		OutLog(" v value= " + str)
		OutLog("")

	End Sub


	'' ------------ Display DshEC_NameList --------------

	Public Shared Sub disp_DshEC_NameList(ByRef rsp_info As DshEC_NameList)
		' Decodes each entry's min, max and default with that entry's own format and size, so
		' entries of mixed formats in one list display correctly.
		Dim i As Integer
		Dim str As String

		OutLog("----- S2F30 DshEC_NameList -----")
		OutLog(" vid count = " + rsp_info.count.ToString())
		If (rsp_info.count > 0) Then

			For i = 0 To rsp_info.count - 1
				OutLog(" " + i.ToString + ". id = " + rsp_info.list(i).vid.ToString)
				OutLog(" name = " + rsp_info.list(i).name)
				OutLog(" format = " + rsp_info.list(i).format.ToString)
				OutLog("    size = " + rsp_info.list(i).size.ToString)

				str = DshLib.DshPtrToFmtDataString(rsp_info.list(i).ecmin, rsp_info.list(i).format, rsp_info.list(i).size)
				OutLog("    min_val= " + str)
				str = DshLib.DshPtrToFmtDataString(rsp_info.list(i).ecmax, rsp_info.list(i).format, rsp_info.list(i).size)
				OutLog("    max_val= " + str)
				str = DshLib.DshPtrToFmtDataString(rsp_info.list(i).ecdef, rsp_info.list(i).format, rsp_info.list(i).size)
				OutLog(" default= " + str)

				OutLog("    units = " + rsp_info.list(i).units)
			Next i
		End If

	End Sub

	'' ------------ Display DshSV_NameList --------------

	Public Shared Sub disp_DshSV_NameList(ByRef rsp_info As DshSV_NameList)
		' Logs only the id, name and units of each entry. No value is decoded here.
		Dim i As Integer

		OutLog("----- S1F4 DshSV_NameList -----")
		OutLog(" vid count = " + rsp_info.count.ToString())
		If (rsp_info.count > 0) Then

			For i = 0 To rsp_info.count - 1
				OutLog(" " + i.ToString + ". id = " + rsp_info.list(i).vid.ToString)
				OutLog(" name = " + rsp_info.list(i).name)
				OutLog("    units = " + rsp_info.list(i).units)
			Next i
		End If

	End Sub

	'' ------------- disp_linked_var ----------

#Region "---- Function disp_linked_var ------"
	''' <summary>
	''' Indentation is six spaces plus two per level, so lvl 0 gives 6 and lvl 2 gives 10. Each vid
	''' is loaded as a new DshV for eqid. A format-0 entry shows its child count as its value, then
	''' recurses with lvl + 1. An invalid id logs a message and leaves only this call, so the
	''' remaining siblings at this level are skipped while outer levels go on with their next
	''' entries.
	''' </summary>
	Public Shared Sub disp_linked_var(ByVal eqid As Integer, ByVal v_count As Integer, ByVal v_list() As UInteger, ByVal lvl As Integer)
		Dim i As Integer
		Dim str_space As String
		Dim v As DshV
		Dim v_value As String

		' disply space for level
		str_space = "      " ' 6 spaces
		' Runs lvl times, so no extra spaces are added at level 0.
		For i = lvl To 1 Step -1
			str_space = str_space + "  " ' 2 spaces
		Next

		For i = 0 To v_count - 1
			v = New DshV(eqid, v_list(i))

			If (v.valid = False) Then
				OutLog(" !! vid : " + v_list(i).ToString + " invalid id")
				Exit Sub
			End If

			' A list-format variable has no scalar value to decode, so its child count is shown
			' instead.
			If (v.format = 0) Then
				v_value = v.list_vcount.ToString
			Else
				v_value = DshLib.DshPtrToFmtDataString(v.value, v.format, v.size)
			End If

			OutLog(str_space + i.ToString + ". vid = " + v.id.ToString + "  " + v.name)
			OutLog(str_space + "         value = " + v_value)

			If (v.format = 0) Then
				disp_linked_var(eqid, v.list_vcount, v.list_vid_list, lvl + 1)
			End If

		Next

	End Sub
#End Region

End Class

Class disp_trace_info

	Private Shared Sub OutLog(ByVal str As String)
		DshLog.log(str + vbLf)
	End Sub

	'' ------------ Display DshTrace --------------

#Region "--------- Function - disp_DshTrace"

	''' <summary>
	''' Logs the trace settings, then loads each svid as a DshSV to print its id, left-padded to
	''' width 5 by DshLib.LeftPad, followed by its name.
	''' </summary>
	Public Shared Sub disp_DshTrace(ByVal eqid As Integer, ByRef info As PrilavelTrace)
		Dim i As Integer
		Dim v As DshSV

		OutLog("----- DshTrace Class Information -----")
		OutLog(" traceid = " + info.traceid)
		OutLog(" dsper = " + info.dsper)
		OutLog(" total_sample = " + info.total_sample.ToString)
		OutLog(" group size = " + info.group_size.ToString)
		OutLog(" svid_count = " + info.svid_count.ToString)

		If (info.svid_count > 0) Then
			For i = 0 To info.svid_count - 1
				v = New DshSV(eqid, info.svid_list(i))

				OutLog(" " + i.ToString + ". " + DshLib.LeftPad(v.id.ToString, 5) + " " + v.name)
			Next
		End If

	End Sub

#End Region

	'' ------------ Display DshTraceData --------------

	Public Shared Sub disp_DshTraceData(ByVal eqid As Integer, ByRef info As DshTraceData)
		' Samples are stored group after group in info.list, with vid_count items per group, so n
		' = i * vid_count + j. Example: vid_count 3, group 1, item 2 gives n = 5. Item j takes its
		' svid from trace_class.svid_list(j), which is the same for every group.
		Dim i, total_count, svid_count, j, n As Integer
		Dim v As DshSV
		Dim str As String

		OutLog("----- DshTraceDatas Class Information -----")
		OutLog(" traceid = " + info.traceid)
		OutLog(" smpln = " + info.sample_no.ToString)
		OutLog(" stime = " + info.sample_time)

		total_count = info.count
		OutLog(" count = " + total_count.ToString())

		' The number of groups comes from trace_class.group_size, not from info.count. info.count
		' is only logged.
		svid_count = info.trace_class.group_size

		For i = 0 To svid_count - 1
			OutLog(" g-" + i.ToString)
			For j = 0 To info.vid_count - 1

				n = i * info.vid_count + j
				v = New DshSV(eqid, info.trace_class.svid_list(j))

				OutLog(" " + j.ToString + ". svid = " + v.id.ToString + " " + v.name)
				str = DshLib.DshPtrToFmtDataString(info.list(n).value, info.list(n).format, info.list(n).size)
				OutLog(" sval = " + str)
			Next

		Next
	End Sub

End Class

Class dlg_id
#Region "------ Shared Function DlgBox --------"
	''' <summary>
	''' Shows formDLG modally with the caption, label and message. Once it closes, copies the form's
	''' newmsg into the ByRef argument and returns its result. Both are read inside the Using block,
	''' before the form is disposed.
	''' </summary>
	Public Shared Function DlgBox(ByVal tit As String, ByVal inst As String, ByVal msg As String, ByRef newmsg As String) As Integer
		Using f1 As New formDLG
			f1.setCaption(tit)
			f1.setLabCap(inst)
			f1.setMsg(msg)
			f1.ShowDialog()

			newmsg = f1.newmsg
			Return f1.result
		End Using
	End Function
#End Region

#Region "----- Shared Function DlgConfirm  -------"
	''' <summary>
	''' Sets the caption and message and shows formDlgOkcancel modally. The answer is read through
	''' the type name formDlgOkcancel.result, after the Using block has disposed f1.
	''' </summary>
	Public Shared Function DlgConfirm(ByVal tit As String, ByVal inst As String) As Boolean
		Using f1 As New formDlgOkcancel
			f1.caption = tit
			f1.message = inst
			f1.ShowDialog()
		End Using

		Return formDlgOkcancel.result
	End Function

#End Region
End Class

Class disp_substrate_info

	Private Shared Sub OutLog(ByVal str As String)
		DshLog.log(str + vbLf)
	End Sub

#Region "-------- Sub Routine - disp_DshSubst"
	''' <summary>
	''' Logs every substrate field, with state and enum-like fields converted by ToString. Only the
	''' history count is logged; disp_DshLocHist prints the entries.
	''' </summary>
	Public Shared Sub disp_DshSubst(ByRef info As DshSubst)
		OutLog("----- DshSubst Class Information ----")
		OutLog(" state = " + info.state.ToString)
		OutLog(" name = " + info.name)

		OutLog(" acquired_id = " + info.acquired_id)
		OutLog(" lot_id = " + info.lot_id)
		OutLog(" location = " + info.location)
		OutLog(" source = " + info.source)
		OutLog(" destination = " + info.destination)
		OutLog(" batch_location = " + info.batch_location)
		OutLog(" pos_in_batch = " + info.pos_in_batch)

		OutLog(" id_status = " + info.id_status.ToString)
		OutLog(" material_status = " + info.material_status.ToString)
		OutLog(" proc_state = " + info.proc_state.ToString)
		OutLog(" loc_state = " + info.loc_state.ToString)
		OutLog(" usage = " + info.usage.ToString)
		OutLog(" type = " + info.type.ToString)
		OutLog(" hist_count = " + info.hist_count.ToString)

	End Sub

#End Region

#Region "------ Sub Routine - disp_DshLocHist -------"
	''' <summary>
	''' Logs each location-history entry with its time in and time out. When hist_count is zero or
	''' less, only the count line is written.
	''' </summary>
	Public Shared Sub disp_DshLocHist(ByRef info As DshSubst)
		Dim i As Integer

		OutLog("----- DshSubst - LocHist information -----")
		OutLog(" hist count = " + info.hist_count.ToString)

		If (info.hist_count > 0) Then
			For i = 0 To info.hist_count - 1
				OutLog(" " + i.ToString + ". Location = " + info.hist_list(i).location)
				OutLog(" TimeIn = " + info.hist_list(i).time_in)
				OutLog(" TimeOut = " + info.hist_list(i).time_out)
			Next
		End If
	End Sub
#End Region

End Class

Class disp_spool

	Private Shared Sub OutLog(ByVal str As String)
		DshLog.log(str + vbLf)
	End Sub

#Region "------------ Function disp_DshSpool -------------"
	''' <summary>
	''' Checks all 128 slots of info.list in turn. A slot that is Nothing or has a zero count is
	''' skipped. Each remaining stream is printed with its function count and each
	''' S&lt;n&gt;F&lt;m&gt; pair, followed by a blank line.
	''' </summary>
	Public Shared Sub disp_DshSpool(ByRef info As DshSpool)
		OutLog("----- DshSpool Class Information -----")
		Dim i, j As Integer
		Dim n As Integer

		For i = 0 To 127
			If info.list(i) Is Nothing Then
			Else
				If info.list(i).count = 0 Then
				Else
					n = info.list(i).stream
					OutLog("      stream  = S" + n.ToString)
					OutLog("      f count = " + info.list(i).count.ToString)

					For j = 0 To info.list(i).count - 1
						OutLog("      " + j.ToString + ". S" + n.ToString + "F" + info.list(i).func_list(j).ToString)
					Next

					OutLog("")
				End If
			End If
		Next

		OutLog("")
	End Sub

#End Region

#Region "----- Function disp_DshSpoolSend --------"
	''' <summary>
	''' Unlike disp_DshSpool, walks only the first info.count entries and does not test them for
	''' Nothing.
	''' </summary>
	Public Shared Sub disp_DshSpoolSend(ByRef info As PrilavelSpoolSend)
		OutLog("----- DshSpoolSend Class Information -----")
		Dim i, j, n As Integer

		OutLog("    count   = " + info.count.ToString)
		For i = 0 To info.count - 1
			n = info.list(i).stream
			OutLog("      stream  = S" + n.ToString)
			OutLog("      f count = " + info.list(i).count.ToString)

			For j = 0 To info.list(i).count - 1
				OutLog("      " + j.ToString + ". S" + n.ToString + "F" + info.list(i).func_list(j).ToString)
			Next
			OutLog("")
		Next

		OutLog("")
	End Sub
#End Region

#Region "----- Function disp_DshSpoolRsp ---------"
	''' <summary>
	''' Adds the overall rsack and the per-stream strack to the send layout. No blank line is
	''' written between streams, only one at the end.
	''' </summary>
	Public Shared Sub disp_DshSpoolRsp(ByRef info As DshSpoolRsp)
		OutLog("----- DshSpoolRsp Class Information -----")
		Dim i, j, n As Integer

		OutLog("    rsack   = " + info.rsack.ToString)
		OutLog("    count   = " + info.count.ToString)
		For i = 0 To info.count - 1
			n = info.list(i).stream
			OutLog("      stream  = S" + n.ToString)
			OutLog("      strack  = " + info.list(i).strack.ToString)
			OutLog("      f count = " + info.list(i).count.ToString)

			For j = 0 To info.list(i).count - 1
				OutLog("      " + j.ToString + "  S" + n.ToString + "F" + info.list(i).func_list(j).ToString)
			Next
		Next

		OutLog("")
	End Sub
#End Region

End Class
