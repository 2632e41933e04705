Imports ObdeLia

Class s2f45_proc

    ''' <summary>
    ''' Appends a line feed to each message before it reaches DshLog.log.
    ''' </summary>
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

End Class
