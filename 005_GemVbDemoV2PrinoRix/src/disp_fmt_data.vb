' Only a private OutLog helper is present, sending each line to DshLog.
Option Explicit On 

Class disp_fmt_data
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub

End Class
