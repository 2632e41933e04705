' Dumps S14F19 reticle action requests and S14F20 responses held in unmanaged memory. Each
' top-level structure holds a count and a pointer to a native array of pointers. The code copies
' those pointers into a managed IntPtr array, marshals each into a TRACT_PARA and hands it with
' its index to disp_TRACT_PARA, which decides how to read the value. Error entries of the response
' go to disp_err_info.disp_TERR_INFO instead.
Imports ObdeLia
Imports System.Runtime.InteropServices

Friend Class disp_s14f19

Private Shared Sub OutLog(ByVal str As String)
  DshLog.log(str & vbLf)

End Sub

Public Shared Sub disp_TRACT_INFO(ByRef info As ObdeLia.TRACT_INFO)
  OutLog("----- TRACT_INFO - S14F19 Reticle Action Information ----")
  OutLog(" opid = " & info.opid.ToString())

  Dim objspec As String = ""

  ' A zero objspec pointer leaves the empty string, so the line still prints, just with no value.
  If info.objspec <> Nothing Then
    objspec = Marshal.PtrToStringAnsi(info.objspec)
  End If

  OutLog(" objspec = " & objspec)

  Dim action As String = Marshal.PtrToStringAnsi(info.action)
  OutLog(" action = " & action)

  OutLog(" sp_count = " & info.sp_count.ToString())
  If info.sp_count > 0 Then
    ' VB array bounds are upper indexes, so sp_count - 1 gives exactly sp_count slots, e.g. 3
    ' gives indices 0 to 2, matching the Marshal.Copy length.
    Dim ptr_arr(info.sp_count - 1) As IntPtr

    Marshal.Copy(info.sp_list, ptr_arr, 0, info.sp_count)
    Dim i As Integer
    Dim para As ObdeLia.TRACT_PARA
    For i = 0   To info.sp_count - 1
      para = Marshal.PtrToStructure(ptr_arr(i), GetType(ObdeLia.TRACT_PARA))
      disp_TRACT_PARA(i, para)

    Next
  End If


End Sub

Public Shared Sub disp_TRACT_PARA(ByVal i As Integer, ByRef para As TRACT_PARA)
  Dim sp_name As String = Marshal.PtrToStringAnsi(para.sp_name)

  OutLog(" i-" & i.ToString())
  OutLog(" sp_name = " & sp_name)

  ' sp_index decides how sp_val is read: string-capable kinds dereference it as an ANSI string, U4
  ' kinds convert the pointer field's own value to Integer, and LIST_TYPE prints the raw pointer
  ' as a number; any other index prints only the name.
  Select Case (para.sp_index)
    Case ObdeLia.TRACT_PARA_TYPE.STRING_TYPE
      Dim spval As String = Marshal.PtrToStringAnsi(para.sp_val)
      OutLog(" sp_val = " & spval)

    Case ObdeLia.TRACT_PARA_TYPE.U4_TYPE
      Dim spval_u4 As Integer = para.sp_val
      OutLog(" sp_val = " & spval_u4.ToString)


    Case ObdeLia.TRACT_PARA_TYPE.STRING_OR_U4_TYPE
      Dim strog_val As String = Marshal.PtrToStringAnsi(para.sp_val)
      OutLog(" sp_val = " & strog_val)

    Case ObdeLia.TRACT_PARA_TYPE.STRING_OR_LIST_TYPE
      Dim str_val As String = Marshal.PtrToStringAnsi(para.sp_val)
      OutLog(" sp_val = " & str_val)

    Case ObdeLia.TRACT_PARA_TYPE.U4_OR_LIST_TYPE
      Dim u4_val As Integer = para.sp_val
      OutLog(" sp_val = " & u4_val.ToString)

    Case ObdeLia.TRACT_PARA_TYPE.LIST_TYPE
      Dim list_ptr As Integer = para.sp_val
      OutLog(" sp_val = " & list_ptr.ToString)
  End Select

End Sub

Public Shared Sub disp_TRACT_ERR_INFO(ByRef pinfo As ObdeLia.TRACT_ERR_INFO)
  OutLog("----- TRACT_ERR_INFO - S14F20 Response Information -----")
  OutLog(" svcack = " & pinfo.svcack.ToString())

  OutLog(" linkid = " & pinfo.linkid.ToString())

  OutLog(" sp_count = " & pinfo.sp_count.ToString())
  If pinfo.sp_count > 0 Then
    Dim ptr_arr(pinfo.sp_count - 1) As IntPtr

    Marshal.Copy(pinfo.sp_list, ptr_arr, 0, pinfo.sp_count)
    Dim i As Integer
    Dim para As ObdeLia.TRACT_PARA
    For i = 0   To pinfo.sp_count - 1
      para = Marshal.PtrToStructure(ptr_arr(i), GetType(ObdeLia.TRACT_PARA))
      disp_TRACT_PARA(i, para)
    Next
  End If

  OutLog(" err_count = " & pinfo.err_count.ToString())
  If pinfo.err_count > 0 Then
    Dim ptr_arr(pinfo.err_count - 1) As IntPtr
    Marshal.Copy(pinfo.err_list, ptr_arr, 0, pinfo.err_count)
    Dim i As Integer
    Dim err As ObdeLia.TERR_INFO
    For i = 0   To pinfo.err_count - 1
      err = Marshal.PtrToStructure(ptr_arr(i), GetType(ObdeLia.TERR_INFO))
      disp_err_info.disp_TERR_INFO(i, err)
    Next
  End If

End Sub

End Class
