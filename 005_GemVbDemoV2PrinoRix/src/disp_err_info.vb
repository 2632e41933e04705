' Logs one error entry, turning its ANSI text pointer into a string.
Option Explicit On 

Imports System.Runtime.InteropServices

Class disp_err_info
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

    Public Shared Sub disp_TERR_INFO(ByVal i As Integer, ByRef info As ObdeLia.TERR_INFO)
        Dim errtext As String

        ' i is ByVal, so adding one gives a one-based label without changing the caller's index.
        i = i + 1
        errtext = Marshal.PtrToStringAnsi(info.errtext)

        OutLog(" " & i.ToString() & ". errcode = " & info.errcode.ToString())
        OutLog(" errtext = " & errtext)
    End Sub

End Class
