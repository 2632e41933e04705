' Writes readable dumps of process-job structures from ObdeLia to DshLog, one value per line. Each
' public Shared routine takes one structure, prints a dashed header, walks its count-bounded lists
' and ends with an empty line. Every line goes through the private OutLog helper. The routines
' keep no state and may be called in any order. The S16 response dumps take the function number so
' the header shows which stream 16 message is printed.
Imports ObdeLia

Friend Class disp_prj_info

''' <summary>
''' Appends a line feed to each string before passing it to DshLog.log, so callers pass text without
''' their own line ending, and OutLog("") gives a bare blank line.
''' </summary>
Private Shared Sub OutLog(ByVal str As String)
  DshLog.log(str & vbLf)

End Sub

Public Shared Sub disp_DshPrj(ByRef info As ObdeLia.DshPrj)
  OutLog("----- DshPrj Class Information -----")
  OutLog(" prjid = " & info.prjid)
  OutLog(" state = " & info.state.ToString())
  OutLog(" mf = " & info.mf.ToString())

  OutLog(" carid_count = " & info.carid_count.ToString())
  ' Lists are walked by the stored count field, not by array length, so carid_list must hold at
  ' least carid_count entries; a count of 0 prints only the count line.
  For i As Integer = 0   To info.carid_count - 1 
    OutLog(" " & i.ToString() & ". " & info.carid_list(i))
  Next 
  OutLog(" mid_count = " & info.mid_count.ToString())
  For i As Integer = 0   To info.mid_count - 1
    OutLog(" " & i.ToString() & ". " & info.mid_list(i))
  Next
  OutLog(" prrecipemethod = " & info.prrecipemethod.ToString())
  OutLog(" rcpid = " & info.rcpid)
  OutLog(" prprocessstart = " & info.prprocessstart.ToString())
  OutLog(" ceid_count = " & info.ceid_count.ToString())
  For i As Integer = 0   To info.ceid_count - 1
    OutLog(" " & i.ToString() & ". " & info.pause_ceid_list(i).ToString())
  Next i
  OutLog("")

End Sub

Public Shared Sub disp_DshPrjIdList(ByRef info As ObdeLia.DshPrjIdList)
  OutLog("----- DshPrjIdList Class Information -----")
  OutLog(" id count = " & info.count.ToString())
  For i As Integer = 0  To info.count - 1  
    OutLog(" " & i.ToString() & ". " & info.list(i))
  Next
  OutLog("")

End Sub

Public Shared Sub disp_DshS16Rsp(ByVal func As Integer, ByRef info As ObdeLia.DshS16Rsp)
  OutLog("----- DshS16Rsp Class - S16F" & func.ToString() & " -----")
  Dim count As Integer

  ' The job id line is printed only when func is 6; for any other func, e.g. 12, the dump goes
  ' straight to acka.
  If (func = 6) Then
    OutLog(" prjobid = " & info.prjid)
  End If

  ' acka is shown as a boolean: 0 prints false and any nonzero value, such as 1 or 2, prints true.
  If info.acka = 0 Then
    OutLog(" acka = false")
  Else
    OutLog(" acka = true")
  End If

  count = info.count
  OutLog(" err_count = " & count.ToString())
  If count > 0 Then
    For i As Integer = 0   To count - 1
      OutLog(" " & i.ToString() & ". errcode = " & info.list(i).errcode.ToString)
      OutLog(" errtext = " & info.list(i).errtext)
    Next
  End If
  OutLog("")

End Sub

Public Shared Sub disp_DshS16MultiPrjRsp(ByVal func As Integer, ByRef info As ObdeLia.DshS16MultiPrjRsp)
  OutLog("----- DshS16MultiPrjRsp Class - S16F" & func.ToString() & " -----")
  Dim count As Integer
  count = info.prj_count
  OutLog(" prj_count = " & count.ToString())
  For i As Integer = 0   To count - 1
    OutLog(" " & i.ToString() & ". prjid = " & info.prj_list(i))
  Next i

  If info.acka = 0 Then
    OutLog(" acka = false")
  Else
    OutLog(" acka = true")
  End If

  count = info.err_count
  OutLog(" err_count = " & count.ToString())
  For i As Integer = 0   To count - 1
    OutLog(" " & i.ToString() & ". errcode = " & info.err_list(i).errcode.ToString)
    OutLog(" errtext = " & info.err_list(i).errtext)
  Next
  OutLog("")

End Sub

Public Shared Sub disp_DshPrjStateList(ByRef info As ObdeLia.DshPrjStateList)
  OutLog("----- DshPrjStateList Class -----")
  Dim count As Integer
  count = info.count
  OutLog(" count = " & count.ToString())
  For i As Integer = 0   To count - 1
    OutLog(" " & i.ToString() & ". prjid = " & info.prj_list(i))
    OutLog(" state = " & info.state_list(i).ToString())
  Next
  OutLog("")

End Sub

Public Shared Sub disp_DshPrjCmd(ByRef info As ObdeLia.DshPrjCmd)
  OutLog("----- DshPrjCmd Class -----")
  OutLog(" prjobid = " & info.prjid)
  OutLog(" command = " & info.cmd)
  OutLog(" cp count = " & info.count.ToString())

  For i As Integer = 0   To info.count - 1
    OutLog(" " & i.ToString() & ". cpname = " & info.list(i).name)
    ' Each parameter value is rendered from its raw value using its format code and size through
    ' DshLib.DshPtrToFmtDataString, so one call serves every data type.
    Dim str As String = ObdeLia.DshLib.DshPtrToFmtDataString(info.list(i).value, info.list(i).format, info.list(i).size)
    OutLog(" cpval = " & str)
  Next
  OutLog("")

End Sub

End Class
