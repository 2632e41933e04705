Imports System.Windows.Forms
Imports ObdeLia

Public Class formFPP
	''' <summary>
	''' Set by the parent form; the two callbacks do not use this field and receive their own eqid
	''' argument instead.
	''' </summary>
	Public eqid As Integer = 0				' set by parent(FormMain)
	Private fm As formMain
	Private id_count As Integer				' number of id listed
	Private Const MAX_ID As Integer = 256
	''' <summary>
	''' id_list and name_list are parallel buffers of MAX_ID slots filled by get_id_list; only the
	''' first id_count entries are valid, and combo item i corresponds to id_list(i).
	''' </summary>
	Private id_list(MAX_ID-1) As String
	Private name_list(MAX_ID-1) As String
	''' <summary>
	''' One FPP object serves the whole form: it is created on load and disposed on close, and each
	''' button reads or overwrites its fields in place.
	''' </summary>
	Private fpp_class As PrilavelFPP
	''' <summary>
	''' Reply holder for S7F25. In non-blocking mode callback_S7F25 disposes it; in blocking mode
	''' the click handler does.
	''' </summary>
	Private Shared fpp_rsp As PrilavelFPP		' response information
'----------------------------------------- s7f23
	Private Shared ackc7 As Integer = 0
	''' <summary>
	''' Each delegate is held in a shared field, so the same instance is passed on every send and
	''' stays referenced while a non-blocking send waits for its callback.
	''' </summary>
	Private Shared cback_s7f23 As PrilavelCallback.callback_s7f23 = AddressOf callback_S7F23 
	Private Shared cback_s7f25 As PrilavelCallback.callback_s7f25 = AddressOf callback_S7F25
'
' Form Load
'------------------------------------------------------ Form_Load
	Private Sub formFPP_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load	' Form_Load
		Me.Top = 0				' set window position
		fm = formMain.fm
		' Places the form against the right edge of the main window, at the top of the screen.
		Me.Left = fm.Left + fm.Width

		' Must exist before setup_list, which reads the ID list through fpp_class.
		fpp_class = New PrilavelFPP(" ")		' create new FPP class
		setup_list()
		' Index 0 makes the S7F23 and S7F25 handlers send without waiting; any other index makes
		' them wait for the reply.
		cbBlock.SelectedIndex = 0			' un-block mode
	End Sub
'------------------------------------------------------  Form_Closing
	Private Sub formFPP_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
		fpp_class.Dispose()					' dispose class
		' Re-enables the main form's button so it can open a new instance of this form.
		fm.btnFpp.Enabled = True			' allow btnFpp
	End Sub

'----------------------------------------------------------- 
	Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
		Me.Close()
	End Sub
'-----------------------------------------------------------------
	Private Sub setup_list()						' setup ID_list and name list
		' The returned count is capped by MAX_ID. With 0 the combo keeps "----" and SelectedIndex
		' -1, which the Set, Get and Delete handlers treat as nothing selected.
		id_count = fpp_class.get_id_list(id_list, name_list, MAX_ID)	' get id list
		cbId.Items.Clear()					' clear combo box
		cbId.Text = "----"
		If id_count > 0 Then
			For i As Integer = 0 To id_count - 1
				cbId.Items.Add(id_list(i))
			Next
			cbId.SelectedIndex = 0			' select 1st entry
		End If
	End Sub
'----------------------------------------------------------------
	Private Sub OutLog(ByVal str As String)				' output log
		formMain.fm.OutLog(str & vbLf)
	End Sub
'---------------------------------------------------------------- disp FPP information
	Private Sub disp_fpp_class() 
		disp_fpp_info.disp_DshFPP(fpp_class)
		OutLog("")
	End Sub
'------------------------------------------  alloc new ID
	Private Sub btnAlloc_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAlloc.Click
		Dim dlg_id_str As String = ""
		' Any nonzero dialog result is treated as a cancel, and nothing is allocated.
		If dlg_id.DlgBox("Allocate FPPID ", "AllocateするFPPIDを入力してください。", "FPPID001", dlg_id_str) <> 0 Then Return
		Dim ei As Integer = fpp_class.alloc_id(dlg_id_str)
		OutLog("  fpp_class.alloc_id() ei = " & ei.ToString)
		' After the list is reloaded, the loop looks for the new ID and selects it. If the ID is
		' not in the list, the first entry stays selected.
		setup_list()
		For i As Integer = 0 To id_count - 1
			If id_list(i) = dlg_id_str Then
				cbId.SelectedIndex = i
				Exit For
			End If
		Next
	End Sub
'-------------------------------------------  get id_list
	Private Sub btnGetList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetList.Click
		OutLog("----- ID List ------")
		id_count = fpp_class.get_id_list(id_list, name_list, MAX_ID)
		If id_count = 0 Then 
			OutLog("   No ID available")
		Else
			For i As Integer = 0 To id_count - 1
				OutLog("   " & DshLib.LeftPad(i.ToString,3) & ". = " & id_list(i) & vbLf)
			Next
			' Rebuilds the combo as well, so its indices match the newly read id_list.
			setup_list()
		End If
	End Sub
'------------------------------------------  set info to class
	Private Sub btnSetInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetInfo.Click
		If cbId.SelectedIndex < 0 Then Return
		' The ID comes from id_list by the combo's index, which relies on setup_list adding items
		' in id_list order.
		fpp_class.id = id_list(cbId.SelectedIndex)
		Dim ei As Integer = set_fppinfo()
		' In the code shown, set_fppinfo always returns 0, so the handler always goes on to set().
		If ei <> 0 Then Return
		ei = fpp_class.set()
		OutLog("  fpp_class.set()  ei=" & ei.ToString)
		disp_fpp_class()
	End Sub
'------------------------------------------  text boxes to class (CCODE-1: A, I4  CCODE-2: A, A, U4)
	Private Function set_fppinfo() As Integer
		fpp_class.mdln = txtMdln.Text
		fpp_class.softrev = txtSoftrev.Text

		Dim c1 As New PrilavelCCode(txtCcode_1.Text)
		c1.add_para(txtPpara_1_1.Text)
		' Converts the text to one I4 value in an unmanaged buffer. For example, "123" gives one
		' item, so the count is 1. The buffer is freed right after it is passed to add_para.
		Dim p As IntPtr = DshLib.StringToFormatData(txtPpara_1_2.Text, HSMS.F_I4)
		c1.add_para(HSMS.F_I4, 1, p)
		Runtime.InteropServices.Marshal.FreeCoTaskMem(p)

		Dim c2 As New PrilavelCCode(txtCcode_2.Text)
		c2.add_para(txtPpara_2_1.Text)
		c2.add_para(txtPpara_2_2.Text)
		p = DshLib.StringToFormatData(txtPpara_2_3.Text, HSMS.F_U4)
		c2.add_para(HSMS.F_U4, 1, p)
		Runtime.InteropServices.Marshal.FreeCoTaskMem(p)

		' Replaces any earlier code list, and ccode_count is set to match the two-element array.
		fpp_class.ccode_list = New PrilavelCCode() {c1, c2}
		fpp_class.ccode_count = 2
		Return 0
	End Function
'-------------------------------------------  get information from server
	Private Sub btnGetInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetInfo.Click
		If cbId.SelectedIndex < 0 Then Return
		Dim ei As Integer = fpp_class.get(id_list(cbId.SelectedIndex)) 	' ID
		OutLog("  fpp_class.get() ei=" & ei.ToString)
		' Any non-negative result counts as success; a negative one means the fetch failed, and
		' nothing is displayed.
		If ei >= 0 Then disp_fpp_class()
	End Sub
'------------------------------------------  delete ID
	Private Sub btnDelIno_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelIno.Click
		If cbId.SelectedIndex < 0 Then Return
		Dim ei As Integer = fpp_class.delete(id_list(cbId.SelectedIndex))
		OutLog("  fpp_class.delete() ei=" & ei.ToString)
		' Reloading the list removes the deleted ID and resets the selection to the first entry.
		setup_list()
	End Sub

	Private Sub btnSetState_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSetState.Click
		' Empty or non-numeric text is not applied.
		Dim st As Integer
		If Not Integer.TryParse(txtState.Text, st) Then Return
		' Only changes the local object; no server call is made here.
		fpp_class.state = st
	End Sub

	Private Sub btnGetState_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetState.Click
		OutLog(" state = " & fpp_class.state.ToString)
	End Sub

	Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
		setup_list()
	End Sub

'------------------------------------------------------ Send S7F23
	Private Function get_id() As String		' get selected id
		If id_count = 0 Then
			OutLog("  !! no PPID")
			Return ""
		End If
		' Returns the combo's text, not an id_list entry; the empty string returned above tells
		' callers there is nothing to send.
		Return cbId.Text				' selected ID
	End Function

	Private Sub btnS7F23_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS7F23.Click
		Dim id As String = get_id()
		If id = "" Then Return

		' Loads the stored content from the server into fpp_class, so the message carries the
		' server's copy rather than unsaved text box values.
		If  fpp_class.get(id) < 0 Then	' get class info from server
			OutLog("  ?? " & id & " not found")
			Return
		End If
		Dim s7f23_class As New PrilavelS7F23Send( fpp_class )
		Dim ei As Integer
		If cbBlock.SelectedIndex = 0 Then	' unblock mode
			' Returns at once; the outcome arrives later in callback_S7F23, tagged with user
			' parameter 723.
			ei = s7f23_class.send(ackc7, cback_s7f23, 723UI)
			OutLog("  s7f23_class.send() ei = " & ei.ToString)
		Else
			ei = s7f23_class.send_wait(ackc7)
			OutLog("  S7F23 send_wait(block mode) ei=" & ei.ToString)
		End If
		' Disposed right after the call in both modes.
		s7f23_class.Dispose()
	End Sub
'-------------------------------------------------------- s7f23 call back function
	Private Shared Function callback_S7F23( _
			ByVal eqid As Integer, ByVal end_status As Integer, _
			ByRef ackc7 As Integer, ByVal upara As UInteger) As Integer
		formMain.fm.OutLog("  ! send s7f23 Callback() end_status = " & end_status.ToString & vbLf)
		' ackc7 is reported only when end_status is 0.
		If end_status = 0 Then
			formMain.fm.OutLog("     ackc7 = " & ackc7.ToString & vbLf)
		End If
		Return(0)
	End Function
'------------------------------------------------------  send S7F25
	Private Sub btnS7F25_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnS7F25.Click
		Dim id As String = get_id()
		If id = "" Then Return
		If fpp_class.get(id) < 0 Then	' get class info from server
			OutLog("  ?? " & id & " not found")
			Return
		End If
		' The S7F25 message carries only the ID; the get above only confirms that the ID exists.
		Dim s7f25_class As New PrilavelS7F25Send( id)

		' A new reply object is created for each send. In non-blocking mode the callback receives
		' it through its info parameter, so a later send overwriting this field does not affect an
		' earlier reply.
		fpp_rsp = New PrilavelFPP					' create reply class
		Dim ei As Integer
		If cbBlock.SelectedIndex = 0 Then	' unblock mode
			ei = s7f25_class.send(fpp_rsp, cback_s7f25, 725UI)
			OutLog("  s7f25_class.send() ei = " & ei.ToString)
		Else
			ei = s7f25_class.send_wait(fpp_rsp)		' synchno mode
			OutLog("  S7F25 send_wait(block mode) ei=" & ei.ToString)
			' The reply is shown only when the send succeeds, and disposed in either case.
			If ei = 0 Then
				disp_fpp_info.disp_DshFPP(fpp_rsp)
				OutLog("")
			End If
			fpp_rsp.Dispose()
		End If
		s7f25_class.Dispose()
	End Sub
'-------------------------------------------------------- s7f25 call back function
	Private Shared Function callback_S7F25( _
			ByVal eqid As Integer, ByVal end_status As Integer, _
			ByRef info As PrilavelFPP, ByVal upara As UInteger) As Integer
		formMain.fm.OutLog("  ! s7f25_send callback() end_status = " & end_status.ToString & vbLf)
		If end_status = 0 Then
			disp_fpp_info.disp_DshFPP(info)
		End If
		' Disposed whatever end_status is, because the non-blocking path in btnS7F25_Click never
		' disposes the reply itself.
		info.Dispose()						' must dispose reply class
		Return(0)
	End Function

End Class
