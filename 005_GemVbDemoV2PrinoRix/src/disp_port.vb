' Logs carrier and port action messages and their replies to DshLog, with each block opened by a
' header line and closed by a blank line. The two action dumps print a subject line, then name and
' value pairs for the parameters, with values rendered by DshPtrToFmtDataString from value, format
' and size. The reply dumps share one shape: an acknowledge code, an error count, and each error's
' code and text, bounded by the count field.
Option Explicit On

Class disp_port
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    '=====================================================================
    Public Shared Sub disp_DshPortAction(ByRef info As ObdeLia.DshPortAction)
        ' Identifies the target by a numeric port; disp_DshPortGroupAction differs only in naming
        ' a group instead.
        Dim x As Integer
        Dim count As Integer
        Dim str As String

        OutLog("----- DshPortAction Class -----")
        OutLog(" action = " & info.action)
        OutLog(" port = " & info.port.ToString())

        count = info.count
        OutLog(" para count = " & count.ToString())

        For x = 0 To count - 1
            OutLog(" " & x.ToString() & ". para name = " & info.list(x).name)
            ' The value text depends on format and size together, and both come from the same list
            ' entry as the value.
            str = ObdeLia.DshLib.DshPtrToFmtDataString(info.list(x).value, info.list(x).format, info.list(x).size)
            OutLog(" para val = " & str)
        Next
        OutLog("")
    End Sub

    '=====================================================================
    Public Shared Sub disp_DshPortGroupAction(ByRef info As ObdeLia.DshPortGroupAction)
        Dim x As Integer
        Dim count As Integer
        Dim str As String

        OutLog("----- DshPortGroupAction Class -----")
        OutLog(" action = " & info.action)
        OutLog(" group name = " & info.group_name)

        count = info.count
        OutLog(" para count = " & count.ToString())

        For x = 0 To count - 1
            OutLog(" " & x.ToString() & ". para name = " & info.list(x).name)
            str = ObdeLia.DshLib.DshPtrToFmtDataString(info.list(x).value, info.list(x).format, info.list(x).size)
            OutLog(" para val = " & str)
        Next
        OutLog("")
    End Sub

    '=======================================================
    Public Shared Sub disp_DshPortAccess(ByRef info As ObdeLia.PrilavelPortAccess)
        ' Prints the access mode, then each port number on its own line.
        Dim x As Integer
        Dim count As Integer

        OutLog("----- DshPortAccess Class -----")
        OutLog(" mode = " & info.mode)

        count = info.count
        OutLog(" port count = " & count.ToString())
        For x = 0 To count - 1
            OutLog(" " & x.ToString() & ". port = " & info.port_list(x).ToString())
        Next
        OutLog("")
    End Sub

    Public Shared Sub disp_DshCarActionRsp(ByRef info As ObdeLia.DshCarActionRsp)
        Dim x As Integer
        Dim count As Integer

        OutLog("----- DshCarActionRsp Class -----")
        OutLog(" caack = " & info.caack.ToString())

        count = info.count
        OutLog(" err count= " & count.ToString())
        For x = 0 To count - 1
            OutLog(" " & x.ToString() & ". errcode = " & info.list(x).errcode.ToString())
            OutLog(" errtext = " & info.list(x).errtext)
        Next
        OutLog("")
    End Sub

    Public Shared Sub disp_DshPortActionRsp(ByRef info As ObdeLia.PrilavelPortActionRsp)
        Dim x As Integer
        Dim count As Integer

        ' Has the same layout as disp_DshCarActionRsp; only the header, labelled S3F23,F25,
        ' differs.
        OutLog("----- DshPortActionRsp Class (S3F23,F25)-----")
        OutLog(" caack = " & info.caack.ToString())

        count = info.count
        OutLog(" err count= " & count.ToString())
        For x = 0 To count - 1
            OutLog(" " & x.ToString() & ". errcode = " & info.list(x).errcode.ToString())
            OutLog(" errtext = " & info.list(x).errtext)
        Next
        OutLog("")
    End Sub

    ''' <summary>
    ''' Unlike the other replies, each error entry carries its port, printed before the code and
    ''' text.
    ''' </summary>
    Public Shared Sub disp_DshPortAccessRsp(ByRef info As ObdeLia.DshPortAccessRsp)
        Dim x As Integer
        Dim count As Integer

        OutLog("----- DshPortAccessRsp Class -----")
        OutLog(" caack = " & info.caack.ToString())

        count = info.count
        OutLog(" err count= " & count.ToString())
        For x = 0 To count - 1
            OutLog(" " & x.ToString() & ". port = " & info.list(x).port.ToString())
            OutLog(" errcode = " & info.list(x).errcode.ToString())
            OutLog(" errtext = " & info.list(x).errtext)
        Next
        OutLog("")
    End Sub

End Class
