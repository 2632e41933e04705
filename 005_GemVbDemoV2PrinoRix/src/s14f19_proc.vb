Imports System.Runtime.InteropServices
Imports ObdeLia


Friend Class s14f19_proc
    ''' <summary>
    ''' Public Shared, so any code in the assembly can read or change these between requests.
    ''' </summary>
    Public Shared SV_OPT As Integer = 1

    ''' <summary>
    ''' s14f19 reads this on every call, so a change takes effect from the next request onward.
    ''' </summary>
    Public Shared s14f19_flag As Integer = 0

#Region "  Commom Func"
    Private Shared Sub OutLog(ByVal str As String)
        ' Adds a line feed to each message, so callers pass text without a line ending.
        DshLog.log(str & vbLf)
    End Sub
#End Region

    ''' <summary>
    ''' Reticle action request (S14F19) answered with S14F20; s14f19_flag other than 0 takes the
    ''' generic service form (s14f19_GEN) instead.
    ''' </summary>
    Public Shared Sub s14f19(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        If s14f19_flag <> 0 Then
            s14f19_GEN(eqid, trid, smsg)
            Return
        End If
        OutLog("  S14F19 : Reticle Action Request")
        Dim info As New TRACT_INFO
        Dim erinfo As New TRACT_ERR_INFO
        ' A return of 0 means the decode worked. Only then is info shown and then freed, so
        ' freeing happens only for a decoded message.
        If dsh_lib.DshDecodeS14F19_Rtc(smsg, info) = 0 Then
            disp_s14f19.disp_TRACT_INFO(info)
            erinfo.svcack = formAckSet.get_ack_data(formAckSet.ACK_S14F19)
            dsh_lib.DshFreeTRACT_INFO(info)
        Else
            OutLog("  !! S14F19 decode error")
            ' On a decode failure, svcack is set to 1 and an S14F20 reply is still sent.
            erinfo.svcack = 1
        End If

        ' A VB array bound of 1033 gives 1034 bytes. The same buffer is handed to both setup and
        ' build calls.
        Dim buff(1033) As Byte
        Dim rmsg As New DshMessage
        dsh_lib.DshSetupMsgForSend(rmsg, 14, 20, 0, buff, buff.Length)
        dsh_lib.DshMakeS14F19_RtcResponse(erinfo, rmsg, buff, buff.Length)
        dsh_lib.DshResponseSxFy(eqid, trid, rmsg, callback_def.cback_rsp)
        ' Blocks until the reply for this transaction id has been sent, so the handler returns
        ' only after that.
        DshEngine.wait_rsp_sent(trid)
    End Sub

    Public Shared Sub s14f19_GEN(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)
        OutLog("  S14F19 : Generic Service Request")
        Dim info As New TS14F19_INFO
        Dim erinfo As New TS14F20_ERR_INFO
        If dsh_lib.DshDecodeS14F19(smsg, info) = 0 Then
            disp_s14f19_GEN(info)
            erinfo.svcack = formAckSet.get_ack_data(formAckSet.ACK_S14F19)
            ' The reply's linkid echoes the request's opid. On a decode failure, linkid keeps its
            ' default value.
            erinfo.linkid = info.opid
            dsh_lib.DshFreeTS14F19_INFO(info)
        Else
            OutLog("  !! S14F19 decode error")
            erinfo.svcack = 1
        End If

        Dim buff(1033) As Byte
        Dim rmsg As New DshMessage
        dsh_lib.DshSetupMsgForSend(rmsg, 14, 20, 0, buff, buff.Length)
        dsh_lib.DshMakeS14F19Response(erinfo, rmsg, buff, buff.Length)
        dsh_lib.DshResponseSxFy(eqid, trid, rmsg, callback_def.cback_rsp)
        DshEngine.wait_rsp_sent(trid)
    End Sub

    Private Shared Sub disp_s14f19_GEN(ByRef info As TS14F19_INFO)
        OutLog("----- TS14F19_INFO - S14F19 Generic Service Information ----")
        OutLog(" opid = " & info.opid.ToString)
        OutLog(" objspec = " & Marshal.PtrToStringAnsi(info.objspec))
        OutLog(" svcname = " & Marshal.PtrToStringAnsi(info.svcname))
        OutLog(" sp_count = " & info.sp_count.ToString)
        ' sp_list is read as sp_count pointers, each pointing to a TGSV_PARA. This loop runs
        ' before s14f19_GEN frees info.
        If info.sp_count > 0 Then
            Dim ptr_arr(info.sp_count - 1) As IntPtr
            Marshal.Copy(info.sp_list, ptr_arr, 0, info.sp_count)
            For i As Integer = 0 To info.sp_count - 1
                ' Copies each parameter structure out of unmanaged memory into a managed value.
                Dim para As TGSV_PARA = CType(Marshal.PtrToStructure(ptr_arr(i), GetType(TGSV_PARA)), TGSV_PARA)
                disp_s14f19_para(i, para)
            Next
        End If
    End Sub

    Private Shared Sub disp_s14f19_para(ByVal i As Integer, ByRef pinfo As TGSV_PARA)
        ' spval is turned into text using the item's format code and byte size.
        OutLog(" " & i.ToString & ". spname = " & Marshal.PtrToStringAnsi(pinfo.spname) & _
               " fmt = " & HSMS.get_ic_name(pinfo.fmt) & _
               " spval = " & DshLib.DshPtrToFmtDataString(pinfo.spval, pinfo.fmt, pinfo.size))
    End Sub

End Class
