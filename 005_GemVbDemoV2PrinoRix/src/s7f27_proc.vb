Imports ObdeLia

''' <summary>
''' S7F27 : process program verification send
''' </summary>
Class s7f27_proc
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s7f27(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        OutLog(" S7F27 : Process Program Send ")
        Dim pvs As New PrilavelPVSList()
        Dim ei As Integer = pvs.decode(smsg)
        If ei = 0 Then
            OutLog("  pvs_class.set() ei=" & ei.ToString)
            disp_pp_info.disp_DshPVSList(pvs)
        End If
        Dim rsp As New Stream7Function28Response(eqid)
        rsp.response(trid)
        pvs.Dispose()
        rsp.Dispose()
    End Sub
End Class
