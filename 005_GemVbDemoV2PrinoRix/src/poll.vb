Imports System.Threading
Imports System.Runtime.InteropServices
Imports ObdeLia

''' <summary>
''' Moves the primary messages the engine hands to poll_event onto a worker thread, which passes
''' each to its s*f*_proc.
''' </summary>
Public Class poll
    Public fm As formMain
    Dim thread As Thread
    Public eqid As Integer = 0

    Public Structure POLL_MSG
        Public eqid As Integer
        Public trid As UInt32
        Public mmsg As IntPtr
    End Structure

    ''' <summary>
    ''' Queue of unmanaged POLL_MSG blocks: poll_event_handler allocates them, poll_thread frees them.
    ''' </summary>
    Public Shared mlist As New DshList(128)
    Shared abort_flag As Integer = 0

    ''' <summary>
    ''' Held in a Shared field so the delegate handed to the engine is not collected.
    ''' </summary>
    Public Shared poll_event As New PrilavelCallback.PrilavelMsgPollEventHandler(AddressOf poll_event_handler)

    Public Sub New()
        fm = formMain.fm
    End Sub

    Public Sub start_poll()
        abort_flag = 0
        thread = New Thread(AddressOf poll_thread)
        thread.Start()
    End Sub

    Public Sub stop_poll()
        abort_flag = 1
    End Sub

    ''' <summary>
    ''' Copies the message and its buffer into CoTaskMem, because the engine may free its own copy
    ''' once this returns.
    ''' </summary>
    Shared Sub poll_event_handler(ByVal eqid As Integer, ByVal trid As UInt32, ByRef mmsg As DshMessage)
        Dim pmsg As New POLL_MSG()
        Dim ptr1 As IntPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(pmsg))
        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(mmsg))

        Dim mp_msg As DshMessage = mmsg

        If mmsg.length > 0 Then
            mp_msg.buffer = Marshal.AllocCoTaskMem(mmsg.length + 1)
            WinAPI.CopyMemory(mp_msg.buffer, mmsg.buffer, CUInt(mmsg.length))
        Else
            mp_msg.buffer = IntPtr.Zero
        End If

        pmsg.eqid = eqid
        pmsg.trid = trid
        Marshal.StructureToPtr(mp_msg, ptr, False)
        pmsg.mmsg = ptr
        Marshal.StructureToPtr(pmsg, ptr1, False)
        mlist.put(ptr1)
        If DshEquipment.msg_free_mode = False Then DshLib.DshFreeMessage(mmsg)
    End Sub

    Sub poll_thread()
        While True
            If abort_flag <> 0 Then Return

            Dim ptr1 As IntPtr = mlist.get()
            If ptr1 = IntPtr.Zero Then
                Thread.Sleep(10)
                Continue While
            End If

            Dim pmsg As POLL_MSG = CType(Marshal.PtrToStructure(ptr1, GetType(POLL_MSG)), POLL_MSG)
            Dim mmsg As DshMessage = CType(Marshal.PtrToStructure(pmsg.mmsg, GetType(DshMessage)), DshMessage)

            do_poll_msg_proc(pmsg.eqid, pmsg.trid, mmsg)

            If mmsg.buffer <> IntPtr.Zero Then Marshal.FreeCoTaskMem(mmsg.buffer)
            Marshal.FreeCoTaskMem(pmsg.mmsg)
            Marshal.FreeCoTaskMem(ptr1)
        End While
    End Sub

    Sub do_poll_msg_proc(ByVal eqid As Integer, ByVal trid As UInt32, ByRef mmsg As DshMessage)
        Dim s As Integer = mmsg.stream
        Dim f As Integer = mmsg.function

        DshLog.log("-----> S" + s.ToString + "F" + f.ToString + " trid = " + trid.ToString + "----" + vbLf)

        Select Case s
            Case 1
                Select Case f
                    Case 15 : s1f15_proc.s1f15(eqid, trid, mmsg)
                    Case 17 : s1f17_proc.s1f17(eqid, trid, mmsg)
                End Select
            Case 2
                Select Case f
                    Case 17 : s2f17_proc.s2f17(eqid, trid, mmsg)
                    Case 23 : s2f23_proc.s2f23(eqid, trid, mmsg)
                    Case 41 : s2f41_proc.s2f41(eqid, trid, mmsg)
                    Case 43 : s2f43_proc.s2f43(eqid, trid, mmsg)
                    Case 45 : s2f45_proc.s2f45(eqid, trid, mmsg)
                    Case 49 : s2f49_proc.s2f49(eqid, trid, mmsg)
                End Select
            Case 3
                Select Case f
                    Case 17 : s3f17_proc.s3f17(eqid, trid, mmsg)
                    Case 23 : s3f23_proc.s3f23(eqid, trid, mmsg)
                    Case 25 : s3f25_proc.s3f25(eqid, trid, mmsg)
                    Case 27 : s3f27_proc.s3f27(eqid, trid, mmsg)
                    Case 35 : s3f35_proc.s3f35(eqid, trid, mmsg)
                End Select
            Case 5
                If f = 1 Then s5f1_proc.s5f1(eqid, trid, mmsg)
            Case 6
                Select Case f
                    Case 1 : s6f1_proc.s6f1(eqid, trid, mmsg)
                    Case 11 : s6f11_proc.s6f11(eqid, trid, mmsg)
                End Select
            Case 7
                Select Case f
                    Case 1 : s7f1_proc.s7f1(eqid, trid, mmsg)
                    Case 3 : s7f3_proc.s7f3(eqid, trid, mmsg)
                    Case 5 : s7f5_proc.s7f5(eqid, trid, mmsg)
                    Case 23 : s7f23_proc.s7f23(eqid, trid, mmsg)
                    Case 25 : s7f25_proc.s7f25(eqid, trid, mmsg)
                    Case 27 : s7f27_proc.s7f27(eqid, trid, mmsg)
                End Select
            Case 10
                Select Case f
                    Case 1 : s10f1_proc.s10f1(eqid, trid, mmsg)
                    Case 3 : s10f3_proc.s10f3(eqid, trid, mmsg)
                    Case 5 : s10f5_proc.s10f5(eqid, trid, mmsg)
                End Select
            Case 14
                Select Case f
                    Case 9 : s14f9_proc.s14f9(eqid, trid, mmsg)
                    Case 11 : s14f11_proc.s14f11(eqid, trid, mmsg)
                    Case 19 : s14f19_proc.s14f19(eqid, trid, mmsg)
                End Select
            Case 15
                Select Case f
                    Case 3 : s15f3_proc.s15f3(eqid, trid, mmsg)
                    Case 5 : s15f5_proc.s15f5(eqid, trid, mmsg)
                    Case 13 : s15f13_proc.s15f13(eqid, trid, mmsg)
                    Case 17 : s15f17_proc.s15f17(eqid, trid, mmsg)
                End Select
            Case 16
                Select Case f
                    Case 5 : s16f5_proc.s16f5(eqid, trid, mmsg)
                    Case 11 : s16f11_proc.s16f11(eqid, trid, mmsg)
                    Case 15 : s16f15_proc.s16f15(eqid, trid, mmsg)
                    Case 17 : s16f17_proc.s16f17(eqid, trid, mmsg)
                    Case 27 : s16f27_proc.s16f27(eqid, trid, mmsg)
                End Select
        End Select
    End Sub
End Class
