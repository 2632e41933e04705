' Dumps remote-command requests and their responses to DshLog, printing each parameter's name and
' formatted value and, for list-type parameters, the nested items.
Imports ObdeLia

Friend Class disp_rc_info

Private Shared Sub OutLog(ByVal str As String)
  DshLog.log(str & vbLf)

End Sub

Public Shared Sub disp_DshRCmd(ByRef info As ObdeLia.PrilavelRCmd)
  OutLog("----- DshRCmd Class Information -----")
  OutLog(" rcmd = " & info.cmd)
  OutLog(" para count = " & info.count.ToString())
  For i As Integer = 0   To info.count - 1
    OutLog(" " & i.ToString() & ". cp name = " & info.list(i).name)
    Dim str As String = ObdeLia.DshLib.DshPtrToFmtDataString(info.list(i).value, info.list(i).format, info.list(i).size)
    OutLog(" cp val = " & str)

    ' Format 0 marks a list parameter: its size is used as the item count, and the items come from
    ' sub_list at the same index i, so sub_list must line up with list position by position.
    If info.list(i).format = 0 Then  ' L
      For j As Integer = 0   To info.list(i).size - 1
        str = ObdeLia.DshLib.DshPtrToFmtDataString(info.sub_list(i).list(j).value, info.sub_list(i).list(j).format, info.sub_list(i).list(j).size)
        OutLog(" " & j.ToString() & ". value = " & str)
      Next

    End If

  Next
  OutLog("")


End Sub

Public Shared Sub disp_DshRCmdRsp(ByRef info As ObdeLia.PrilavelRCmdRsp)
  OutLog("----- DshRCmdRsp Class Information -----")
  OutLog(" hcack = " & info.hcack.ToString())
  OutLog(" count = " & info.count.ToString())
  For i As Integer = 0   To info.count - 1
    OutLog(" " & i.ToString() & ". cp_name = " & info.list(i).cp_name)
    OutLog(" cp_ack = " & info.list(i).cp_ack.ToString())
  Next
  OutLog("")

End Sub

End Class
