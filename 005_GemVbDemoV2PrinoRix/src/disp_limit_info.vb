' Logs limit definitions and limit replies to DshLog. disp_DshLimitList prints a header and then
' passes each entry to disp_DshLimit, so each limit gets its own header and closing blank line
' inside the list's block. The reply dumps print acknowledge codes per variable and per limit id,
' and the S2F48 form adds units and range before the per-limit bounds.
Option Explicit On

Class disp_limit_info
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    Public Shared Sub disp_DshLimitList(ByRef info As ObdeLia.PrilavelLimitList)
        Dim x As Integer

        OutLog("===== DshLimitList Information =====")
        OutLog(" vid count = " & info.count.ToString())
        For x = 0 To info.count - 1
            disp_DshLimit(info.list(x))
        Next
        OutLog("")
    End Sub

    ''' <summary>
    ''' id_list, upper_db and lower_db are read at the same index, and all bounds use the limit's
    ''' single format field with a size of 1.
    ''' </summary>
    Public Shared Sub disp_DshLimit(ByRef info As ObdeLia.DshLimit)
        Dim x As Integer
        Dim value As String

        OutLog("----- DshLimit Class Information -----")
        OutLog(" vid = " & info.vid.ToString() & " " & info.name)
        OutLog(" limitid count = " & info.count.ToString())
        If (info.count > 0) Then
            For x = 0 To info.count - 1
                OutLog(" " & x.ToString() & ". limit id = " & info.id_list(x).ToString())
                value = ObdeLia.DshLib.DshPtrToFmtDataString(info.upper_db(x), info.format, 1)
                OutLog(" upperdb = " & value)
                value = ObdeLia.DshLib.DshPtrToFmtDataString(info.lower_db(x), info.format, 1)
                OutLog(" lowerdb = " & value)
            Next
        End If
        OutLog("")
    End Sub

    ''' <summary>
    ''' vlaack covers the whole reply, lvack each variable and limitack each limit id; limitack is
    ''' read in step with limit_id, so both need count entries.
    ''' </summary>
    Public Shared Sub disp_DshLimitRspList(ByVal eqid As Integer, ByRef info As ObdeLia.PrilavelLimitRspList)
        Dim x As Integer
        Dim y As Integer

        OutLog("----- DshLimitRspList Class Information -----")
        OutLog(" vlaack = " & info.vlaack.ToString())
        OutLog(" count = " & info.count.ToString())
        For x = 0 To info.count - 1
            ' A DshV is built from eqid and the vid only to print the variable's name next to it.
            Dim v As New ObdeLia.DshV(eqid, info.list(x).vid)
            OutLog(" " & x.ToString() & ". vid = " & info.list(x).vid.ToString() & " " & v.name)
            OutLog(" lvack = " & info.list(x).lvack.ToString())
            OutLog(" idcount= " & info.list(x).count.ToString())
            For y = 0 To (info.list(x).count - 1)
                OutLog(" " & y.ToString() & ". limitid = " & info.list(x).limit_id(y).ToString())
                OutLog(" limitack= " & info.list(x).limitack(y).ToString())
            Next
        Next
    End Sub

    Public Shared Sub disp_DshS2F48LimitRspList(ByVal eqid As Integer, ByRef info As ObdeLia.DshS2F48LimitRspList)
        Dim x As Integer
        Dim y As Integer
        Dim value As String

        OutLog("----- DshS2F48LimitRspList Class Information -----")
        OutLog(" count = " & info.count.ToString())

        For x = 0 To info.count - 1
            OutLog(" " & x.ToString() & ". vid = " & info.list(x).vid.ToString() & " " & info.list(x).name)
            OutLog(" units = " & info.list(x).units)
            OutLog(" limitid count = " & info.list(x).count.ToString())
            ' limit_max and limit_min print once per variable, before its limit ids, and share
            ' that variable's format.
            value = ObdeLia.DshLib.DshPtrToFmtDataString(info.list(x).limit_max, info.list(x).format, 1)
            OutLog(" limit_max = " & value)
            value = ObdeLia.DshLib.DshPtrToFmtDataString(info.list(x).limit_min, info.list(x).format, 1)
            OutLog(" limit_min = " & value)
            For y = 0 To info.list(x).count - 1
                OutLog(" " & y.ToString() & ". limit id = " & info.list(x).id_list(y).ToString())
                value = ObdeLia.DshLib.DshPtrToFmtDataString(info.list(x).upper_db(y), info.list(x).format, 1)
                OutLog(" upperdb = " & value)
                value = ObdeLia.DshLib.DshPtrToFmtDataString(info.list(x).lower_db(y), info.list(x).format, 1)
                OutLog(" lowerdb = " & value)
            Next
        Next
    End Sub
End Class
