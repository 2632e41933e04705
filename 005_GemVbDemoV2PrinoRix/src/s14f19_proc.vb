Imports ObdeLia


Friend Class s14f19_proc
    ''' <summary>
    ''' Public Shared, so any code in the assembly can read or change these between requests.
    ''' </summary>
    Public Shared SV_OPT As Integer = 1

    Public Shared s14f19_flag As Integer = 0

#Region "  Commom Func"
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub
#End Region

    Public Shared Sub s14f19(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        
    End Sub

    Public Shared Sub s14f19_GEN(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        
    End Sub

    Private Shared Sub disp_s14f19_GEN(ByRef info As TS14F19_INFO)
      
    End Sub

    Private Shared Sub disp_s14f19_para(ByVal i As Integer, ByRef pinfo As TGSV_PARA)
        
    End Sub

End Class
