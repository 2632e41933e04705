' Logs process program data to DshLog: a program with its body, a program's id and length, a plain
' string list, a list of per-entry acknowledge results, and a raw structure that holds pointers.
Option Explicit On

Imports System.Runtime.InteropServices

Class disp_pp_info
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    Public Shared Sub disp_DshPP(ByRef info As ObdeLia.ProcessProgram)
        OutLog("----- DshPP Class Infromation -----")
        OutLog(" ppid = " & info.ppid)
        OutLog(" ppbody = " & info.ppbody)
        OutLog("")
    End Sub

    ''' <summary>
    ''' Only the id and length are printed, not the body.
    ''' </summary>
    Public Shared Sub disp_DshPPI(ByRef info As ObdeLia.DshPPI)
        OutLog("----- DshPPI Class Information -----")
        OutLog(" ppid = " & info.id)
        OutLog(" length = " & info.length.ToString())
        OutLog("")
    End Sub

    Public Shared Sub disp_DshStrList(ByRef info As ObdeLia.PrilavelStrList)
        Dim x As Integer

        OutLog("----- DshStrList Class Infromation -----")
        OutLog(" count = " & info.count.ToString())
        For x = 0 To info.count - 1
            OutLog(" " & x.ToString() & ". " & info.list(x))
        Next
        OutLog("")
    End Sub

    Public Shared Sub disp_DshPVSList(ByRef list As ObdeLia.PrilavelPVSList)
        OutLog("----- DshPSVList Class Infromation -----")
        OutLog("    ppid    = " & list.id)
        OutLog("    count   = " & list.count.ToString())
        ' Each entry prints its ackc7a code, sequence number and errw7 text, bounded by
        ' list.count.
        For i As Integer = 0 To list.count - 1
            OutLog("      " & i.ToString() & ". ackc7a = " & list.list(i).ackc7a.ToString())
            OutLog("         seqnum = " & list.list(i).seqnum.ToString())
            OutLog("         errw7  = " & list.list(i).errw7)
        Next
        OutLog("")
    End Sub

    ''' <summary>
    ''' ppid and ppbody arrive as pointers and are read with Marshal.PtrToStringAnsi as
    ''' null-terminated ANSI text; unlike the other methods, no blank line ends this block.
    ''' </summary>
    Public Shared Sub disp_TPP_INFO(ByRef info As ObdeLia.TPP_INFO)
        Dim ppid As String
        Dim ppbody As String

        OutLog("----- PP Information -----")
        ppid = Marshal.PtrToStringAnsi(info.ppid)
        OutLog(" ppid = " & ppid)
        ppbody = Marshal.PtrToStringAnsi(info.ppbody)
        OutLog(" ppbody = " & ppbody)
    End Sub
End Class
