''' <summary>
''' DshTermMsg class の情報をログへ表示(出力)する
''' </summary>
''' <remarks></remarks>
Friend Class disp_DshTMsg
    '
    ' 表示出力：DshLog へ出力
    '
    Private Shared Sub OutLog(ByVal str As String)
        ' Every line goes to DshLog with a line feed appended, so an empty string produces a blank
        ' separator line.
        DshLog.log(str + vbLf)
    End Sub
    '
    ' DshTermMsg class の情報を表示
    '
    Public Shared Sub disp_DshTermMsg(ByRef info As ObdeLia.DshTermMsg)
        OutLog("----- DshTermMsg Class Information -----")
        OutLog(" tid = " + info.tid.ToString)
        OutLog(" text = " + info.text)
        OutLog("")
    End Sub
    '
    ' DshTermMultiMsg class の情報を表示
    '
    Public Shared Sub disp_DshTermMultiMsg(ByRef info As ObdeLia.DshTermMultiMsg)
        OutLog("----- DshTermMultiMsg Class Information -----")
        OutLog(" tid = " + info.tid.ToString)
        OutLog(" count = " + info.count.ToString)
        ' Writes one numbered line per entry from 0 to count - 1; a count of 0 writes none.
        For i = 0 To info.count - 1
            OutLog(" " + i.ToString + ". " + info.list(i))
        Next
        OutLog("")
    End Sub

End Class
