' Writes an ERCmd command to DshLog one field per line, choosing how each parameter's value is
' shown from its count, its multi_flag and whether it has a sub_list entry.
Option Explicit On

Class disp_erc_info
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    '=======================================================
    Public Shared Sub disp_DshERCmd(ByRef info As ObdeLia.PrilavelERCmd)
        Dim x As Integer
        Dim count As Integer

        OutLog("----- DshERCmd Class Information -----")
        OutLog(" objspec = " & info.objspec)
        OutLog(" command = " & info.cmd)
        OutLog(" para count = " & info.count.ToString())

        For x = 0 To info.count - 1
            ' The name is taken from para_list(0) for every entry, even for entries whose values
            ' are shown later in other forms.
            OutLog(" " & x.ToString() & ". cpname = " & info.list(x).para_list(0).name)

            Dim str As String
            count = info.list(x).count
            ' The branches are tried in order: a count of zero prints nothing more; multi_flag 0
            ' with no sub_list shows one value; any sub_list shows its data values; multi_flag 1
            ' shows every name and value. So multi_flag 1 with a sub_list present takes the
            ' sub_list branch, and a flag other than 0 or 1 without a sub_list prints no value.
            If (count = 0) Then
            ElseIf (info.list(x).multi_flag = 0 AndAlso info.sub_list(x) Is Nothing) Then
                str = ObdeLia.DshLib.DshPtrToFmtDataString(info.list(x).para_list(0).value, info.list(x).para_list(0).format, info.list(x).para_list(0).size)
                OutLog(" cpval = " & str)
            ElseIf (Not (info.sub_list(x) Is Nothing)) Then
                OutLog(" multi data count = " & info.sub_list(x).count.ToString())
                For y As Integer = 0 To info.sub_list(x).count - 1
                    str = ObdeLia.DshLib.DshPtrToFmtDataString(info.sub_list(x).data_list(y).value, info.sub_list(x).data_list(y).format, info.sub_list(x).data_list(y).size)
                    OutLog(" " & y.ToString() & ", cpval = " & str)
                Next
            ElseIf (info.list(x).multi_flag = 1) Then
                OutLog(" multi para count = " & info.list(x).count.ToString())
                For y As Integer = 0 To info.list(x).count - 1
                    OutLog(" " & y.ToString() & ". cpname = " & info.list(x).para_list(y).name)
                    str = ObdeLia.DshLib.DshPtrToFmtDataString(info.list(x).para_list(y).value, info.list(x).para_list(y).format, info.list(x).para_list(y).size)
                    OutLog(" cpval = " + str)
                Next
            End If
        Next
        OutLog("")
    End Sub
End Class
