''' <summary>
''' Logs an FPP structure through formMain.fm.OutLog, not through DshLog as the other display
''' classes do. After the identity and state fields it walks ccode_list up to ccode_count, printing
''' each code's value and then that code's parameters up to its own para_count. Codes and parameter
''' values are rendered by DshPtrToFmtDataString from their value, format and size, and a blank line
''' closes the block.
''' </summary>
Class disp_fpp_info
    Private Shared Sub OutLog(ByVal str As String)
        formMain.fm.OutLog(str + vbLf)
    End Sub

    Public Shared Sub disp_DshFPP(ByRef info As ObdeLia.PrilavelFPP)
        Dim x As Integer
        Dim y As Integer

        OutLog("----- Class DshFPP - FPP_info() -----")
        OutLog("    id         = " & Convert.ToString(info.fppid))
        OutLog("    name       = " & Convert.ToString(info.name))
        OutLog("    mdln       = " & Convert.ToString(info.mdln))
        OutLog("    softrev    = " & Convert.ToString(info.softrev))
        OutLog("    state      = " & info.state.ToString())
        OutLog("    ccode_count= " & info.ccode_count.ToString())
        For x = 0 To info.ccode_count - 1
            OutLog("     " & x.ToString & ". ccode  = " + ObdeLia.DshLib.DshPtrToFmtDataString(info.ccode_list(x).ccode, info.ccode_list(x).ccode_format, info.ccode_list(x).ccode_size))

            OutLog("      para_count = " + info.ccode_list(x).para_count.ToString())
            For y = 0 To info.ccode_list(x).para_count - 1
                OutLog("        " + y.ToString() + ". ppara = " + ObdeLia.DshLib.DshPtrToFmtDataString(info.ccode_list(x).para_list(y).value, info.ccode_list(x).para_list(y).format, info.ccode_list(x).para_list(y).size))
            Next
        Next

        OutLog("")
    End Sub
End Class
