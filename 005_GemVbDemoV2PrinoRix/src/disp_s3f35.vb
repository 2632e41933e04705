' Dumps S3F35 reticle pod job requests and S3F36 error replies from unmanaged memory to DshLog.
' The request holds three pointer arrays: attributes, remove instructions and place instructions.
' Each is copied into a managed IntPtr array and marshaled entry by entry. Remove instructions
' carry their own attribute arrays, handled the same way, and every attribute goes through
' disp_attr_info, which picks how to read the value from attr_index.
Imports ObdeLia
Imports System.Runtime.InteropServices

Friend Class disp_s3f35

Private Shared Sub OutLog(ByVal str As String)
  DshLog.log(str & vbLf)

End Sub

Public Shared Sub disp_TS3F35_INFO(ByRef info As ObdeLia.TS3F35_INFO)
  OutLog("*----- S3F35 Information ------")
  OutLog(" jobaction = " & Marshal.PtrToStringAnsi(info.jobaction))
  OutLog(" podid = " & Marshal.PtrToStringAnsi(info.podid))
  OutLog(" attr_count = " & info.attr_count.ToString())

  If info.attr_count > 0 Then
    ' Copying happens only for a positive count, so a zero count never touches the native
    ' attr_list pointer.
    Dim ptr_arr(info.attr_count - 1) As IntPtr
    Marshal.Copy(info.attr_list, ptr_arr, 0, info.attr_count)
    Dim i As Integer
    Dim attr As ObdeLia.TRTC_ATTR_INFO
    For i = 0   To info.attr_count - 1
      attr = Marshal.PtrToStructure(ptr_arr(i), GetType(ObdeLia.TRTC_ATTR_INFO))
      disp_attr_info(attr)
    Next

  End If

  OutLog(" remove count= " & info.remove_inst_count.ToString())
  If info.remove_inst_count > 0 Then
    Dim ptr_arr(info.remove_inst_count - 1) As IntPtr
    Marshal.Copy(info.remove_inst_list, ptr_arr, 0, info.remove_inst_count)
    Dim i As Integer

    Dim ap As TRTC_REMOVE_INST_INFO
    For i = 0   To info.remove_inst_count - 1
      ap = Marshal.PtrToStructure(ptr_arr(i), GetType(ObdeLia.TRTC_REMOVE_INST_INFO))
      OutLog(" " & i.ToString() & ". " & Marshal.PtrToStringAnsi(ap.ret_id))
      OutLog(" " & Marshal.PtrToStringAnsi(ap.inst))
      OutLog(" attr_count = " & ap.attr_count.ToString())
      If ap.attr_count > 0 Then
        ' Each remove instruction's attribute pointers go into a separate ptr_arr1, so the outer
        ' ptr_arr still holds the instruction pointers while the inner loop runs.
        Dim ptr_arr1(ap.attr_count - 1) As IntPtr
        Marshal.Copy(ap.attr_list, ptr_arr1, 0, ap.attr_count)
        Dim j As Integer
        Dim attr As ObdeLia.TRTC_ATTR_INFO
        For j = 0   To ap.attr_count - 1
          attr = Marshal.PtrToStructure(ptr_arr1(j), GetType(ObdeLia.TRTC_ATTR_INFO))
          disp_attr_info(attr)
        Next

      End If

    Next
  End If
  OutLog(" place_count = " & info.place_inst_count.ToString())

  If info.place_inst_count > 0 Then
    Dim ptr_arr(info.place_inst_count - 1) As IntPtr
    Marshal.Copy(info.place_inst_list, ptr_arr, 0, info.place_inst_count)
    Dim i As Integer
    Dim ap As TRTC_PLACE_INST_INFO
    For i = 0   To info.place_inst_count - 1
      ap = Marshal.PtrToStructure(ptr_arr(i), GetType(ObdeLia.TRTC_PLACE_INST_INFO))
      OutLog(" " & i.ToString() & ". " & Marshal.PtrToStringAnsi(ap.ret_id))
      OutLog(" " & Marshal.PtrToStringAnsi(ap.inst))

    Next
  End If


End Sub

Public Shared Sub disp_attr_info(ByRef info As ObdeLia.TRTC_ATTR_INFO)
  OutLog(" attrid = " & Marshal.PtrToStringAnsi(info.attrid))
  ' attr_index selects the layout of attrdata: 0, 1 and 6 point to an ANSI string; 2, 3, 4, 7 and
  ' 9 carry the number in the pointer itself; 5 points to a TPACT_CONTENTMAP whose slotid holds
  ' count string pointers; 8 points to a TPACT_SLOTMAP whose slotmap holds count Integers;
  ' anything else prints "????".
  Select Case (info.attr_index)
    Case 0, 1, 6
      OutLog(" attrdata = " & Marshal.PtrToStringAnsi(info.attrdata))
    Case 2, 3, 4, 7, 9
      OutLog(" attrdata = " & CInt(info.attrdata))
    Case 5
      ' A null pointer ends the case after the attrid line, and a count of 0 or less ends it after
      ' the count line, so no empty copy is attempted.
      If info.attrdata = IntPtr.Zero Then Exit Select
      Dim t As TPACT_CONTENTMAP = Marshal.PtrToStructure(info.attrdata, GetType(TPACT_CONTENTMAP))
      OutLog(" attrdata - count = " & t.count)
      If t.count <= 0 Then Exit Select
      Dim slots(t.count - 1) As IntPtr
      Dim i As Integer
      Marshal.Copy(t.slotid, slots, 0, t.count)
      For i = 0   To t.count - 1
        OutLog(" slotid = " & Marshal.PtrToStringAnsi(slots(i)))
      Next
    Case 8
      If info.attrdata = IntPtr.Zero Then Exit Select
      Dim t As TPACT_SLOTMAP = Marshal.PtrToStructure(info.attrdata, GetType(TPACT_SLOTMAP))
      OutLog(" attrdata - count = " & t.count)

      If t.count <= 0 Then Exit Select
      Dim slots(t.count - 1) As Integer
      Dim i As Integer
      ' The Integer overload of Marshal.Copy takes the slot numbers as values, unlike case 5,
      ' which copies pointers and then reads a string from each.
      Marshal.Copy(t.slotmap, slots, 0, t.count)
      For i = 0   To t.count - 1
        OutLog(" slotmap = " & slots(i).ToString)
      Next
    Case Else
      OutLog(" ????")
  End Select

End Sub

Public Shared Sub disp_TS3F36_ERR_INFO(ByRef info As ObdeLia.TS3F36_ERR_INFO)
  OutLog("----- S3F36 error information -----")
  OutLog(" rpmack = " & info.rpmack.ToString())
  OutLog(" count = " & info.err_count.ToString())
  If info.err_count > 0 Then
    Dim ptr_arr(info.err_count - 1) As IntPtr
    ' Error text is read directly from each TERR_INFO as an ANSI string rather than through
    ' disp_err_info, and no blank line closes this dump.
    Marshal.Copy(info.err_list, ptr_arr, 0, info.err_count)

    For i As Integer = 0   To info.err_count - 1
      Dim err As TERR_INFO
      err = Marshal.PtrToStructure(ptr_arr(i), GetType(ObdeLia.TERR_INFO))
      OutLog(" " & i & ". err_code = " & err.errcode.ToString())
      OutLog(" err_text = " & Marshal.PtrToStringAnsi(err.errtext))

    Next

  End If
End Sub

End Class
