' Waits for the next WP message by polling msg_queue every 10 ms until it yields a nonzero pointer
' or abort_flag becomes nonzero. It then copies the record into wp_info, frees the block
' send_wp_msg allocated and returns 0, or returns -1 on abort.
Imports System.Threading

Public Class wp_func


    Public Shared Function wait_msg(ByRef abort_flag As Integer, _
                          ByRef msg_queue As DshList, _
                          ByRef wp_info As DshWpInfo.DSH_WP_MSG) As Integer

        Dim p As IntPtr
        p = New IntPtr(0)
        While (p = IntPtr.Zero And abort_flag = 0)
            p = msg_queue.get
            If (p = IntPtr.Zero) Then
                Thread.Sleep(10)
            End If
        End While
        If (p = IntPtr.Zero) Then Return (-1) '  abort
        wp_info = Runtime.InteropServices.Marshal.PtrToStructure(p, GetType(DshWpInfo.DSH_WP_MSG))
        Runtime.InteropServices.Marshal.FreeCoTaskMem(p)
        Return (0)  '   get a msg

    End Function

End Class
