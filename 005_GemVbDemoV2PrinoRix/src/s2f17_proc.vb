Imports System.Runtime.InteropServices
Imports ObdeLia

Class s2f17_proc
    ''' <summary>
    ''' Replies to an S2F17 date-time request with an S2F18 that holds the current local time as a
    ''' 16-character ASCII string (YYYYMMDDhhmmsscc).
    ''' </summary>
    Public Shared Sub s2f17(ByVal eqid As Integer, ByVal trid As UInteger, ByRef smsg As DshMessage)
        Dim t As DateTime = DateTime.Now
        Dim tstr As String = t.ToString("yyyyMMddHHmmss") + (t.Millisecond \ 10).ToString("D2")

        Dim smsg2 As New DshMessage
        smsg2.stream = 2
        smsg2.function = 18
        smsg2.wbit = 0
        Dim smbuf As IntPtr = Marshal.AllocCoTaskMem(64)
        smsg2.buffer = smbuf
        smsg2.length = 64
        HSMS.D_InitItemPut(smsg2)
        HSMS.D_PutItem(smsg2, 16, tstr, 16)

        DshEquipment.send_response(eqid, trid, smsg2)
        Marshal.FreeCoTaskMem(smbuf)
    End Sub
End Class
