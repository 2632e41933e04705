' Registers primary SECS-II messages and reserved CEID, ECID and SVID numbers on an ObdeLia
' equipment object. It also starts and stops the load, process and unload wp workers and prints
' library data structures to a log window. set_SECS2_msg and set_reserved_variable each run a
' chain of registration calls that stops at the first failure and returns that call's code.
' start_WP must run before stop_WP: it opens the shared monitor form, sets the control and access
' modes, creates and starts the three wp objects, and then wakes the load wp. Every display
' routine sends its text, one line at a time, through DshLog.log to the window handle stored by
' init_log.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports ObdeLia
Public Class SECS2_MsgReg
    '////////////////////////////////////////////////////
    'define SECS2 Msg format for interface
    '--------------------------------------------------
    '   S10F3  termial message
    '   S10F5  terminal message
    '   S14F9  Create Object
    '   S14F11 Delete Object
    '   S14F19 Get Attribute
    '   S16F5  Processing Job Preparation
    '   S16F11 Start Processing a PRJOB
    '   S16F15 Cancel PRJOB
    '   S5F1   Alarm Report
    '   S6F1   Trace Data
    '   S6F11  Charge Data
    '   S7F1   Remote Process Load Inquire
    '   S7F3   Remote Process Load Send
    '   S7F23  Remote Process Recipe Creation
    '   S15F3  carrier object report
    '   S15F5  collection event report
    '================================================    
    Public eqid As Integer = 0
    ''' <summary>
    ''' Must be assigned before set_SECS2_msg is called, because neither constructor sets it; with
    ''' it left as Nothing, the first set_pri_msg call throws.
    ''' </summary>
    Public eq_class As ObdeLia.DshEquipment
    ''' <summary>
    ''' Leaves eqid at 0, the same value as the field initializer, so both constructors give a
    ''' usable eqid.
    ''' </summary>
    Public Sub New()
        eqid = 0
    End Sub
    Public Sub New(ByVal eqid As Integer)
        Me.eqid = eqid
    End Sub
    ''' <summary>
    ''' Registers each primary message as a (stream, function) pair, stream first. Returns 0 only
    ''' when every set_pri_msg call returns 0; otherwise it returns the first nonzero code, and no
    ''' pair after that call is registered.
    ''' </summary>
    Public Function set_SECS2_msg() As Integer
        Dim ei As Integer

        ' Do While True with an unconditional Exit Do at the bottom runs once; it is a block that
        ' any failed check can leave early, skipping all the registrations below it.
        Do While True
            '// S1F15 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(1, 15)
            If ei <> 0 Then Exit Do
            '// S1F17 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(1, 17)
            If ei <> 0 Then Exit Do
            '// S2F17 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(2, 17)
            If ei <> 0 Then Exit Do
            '// S2F23 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(2, 23)
            If ei <> 0 Then Exit Do
            '// S2F41 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(2, 41)
            If ei <> 0 Then Exit Do
            '// S2F43 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(2, 43)
            If ei <> 0 Then Exit Do
            '// S2F45 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(2, 45)
            If ei <> 0 Then Exit Do
            '// S2F49 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(2, 49)
            If ei <> 0 Then Exit Do
            '// S3F17 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(3, 17)
            If ei <> 0 Then Exit Do
            '// S3F23 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(3, 23)
            If ei <> 0 Then Exit Do
            '// S3F25 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(3, 25)
            If ei <> 0 Then Exit Do
            '// S3F27 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(3, 27)
            If ei <> 0 Then Exit Do
            '// S3F35 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(3, 35)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S10F3 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(10, 3)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S10F5 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(10, 5)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S14F9 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(14, 9)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S14F11 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(14, 11)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S14F19 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(14, 19)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S16F5 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(16, 5)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S16F11 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(16, 11)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S16F15 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(16, 15)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S16F17 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(16, 17)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S16F27 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(16, 27)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(5, 1)
            If ei <> 0 Then Exit Do
            '/////////////////////////////////////////////////////////////////////////
            '// S6F1 Trace Data ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(6, 1)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S6F11 Charge Data ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(6, 11)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S6F13 Charge Data ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(6, 13)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(7, 27)
            If ei <> 0 Then Exit Do
            '/////////////////////////////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(7, 29)
            If ei <> 0 Then Exit Do
            '=========================================================================
            '// S10F1 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(10, 1)
            If ei <> 0 Then Exit Do
            '/////////////////////////////////////////////////////////////////////////////////
            '// S14F21 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(14, 21)
            If ei <> 0 Then Exit Do
            '/////////////////////////////////////////////////////////////////////////////////
            '// S7f1
            ei = eq_class.set_pri_msg(7, 1)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S7F3 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(7, 3)
            If ei <> 0 Then Exit Do
            '// S7F5 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(7, 5)
            If ei <> 0 Then Exit Do
            '//////////////////////////////////////////////////////////////////////////
            '// S7F23 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(7, 23)
            If ei <> 0 Then Exit Do
            '// S7F25 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(7, 25)
            If ei <> 0 Then Exit Do
            '/////////////////////////////////////////////////////////////////////////
            '// S15F3 /////////////////////////////////////////////////////////
            '===========================================================================
            ei = eq_class.set_pri_msg(15, 3)
            If ei <> 0 Then Exit Do
            '/////////////////////////////////////////////////////////////////////////
            '// S15F5 //////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(15, 5)
            If ei <> 0 Then Exit Do
            '///////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(15, 13)
            If ei <> 0 Then Exit Do
            '// S15F17 ////////////////////////////////////////////////////////
            ei = eq_class.set_pri_msg(15, 17)
            If ei <> 0 Then Exit Do
            '/////////////////////////////////////////////////////////////////////////
            Exit Do
        Loop
        ' Worked case: if the S1F15 call returns -3, the loop exits right there, -3 comes back,
        ' and none of the later pairs is registered. If all calls succeed, ei holds the last
        ' call's 0.
        Return ei
    End Function
End Class
Class class_SetRsvdVar
    ''' <summary>
    ''' Maps library enum entries to the numeric CEIDs, ECIDs and SVIDs that this equipment uses, on
    ''' eq_class(eqid); eqid must therefore be a valid index into the array. Only a negative result
    ''' counts as failure, so zero or positive codes let the chain go on, unlike set_SECS2_msg,
    ''' which stops on any nonzero code.
    ''' </summary>
    Public Shared Function set_reserved_variable(ByVal fm As formMain, ByVal eqid As Integer, ByVal eq_class() As ObdeLia.DshEquipment) As Integer
        '// set rsvd variable
        '// Import all necessary rsvd variables to equipment class.
        '// Notice that this demo program needs these rsvd variables; other customers might not need them
        fm.OutLog(" * set_reserved_variable()")
        '// when import error , ei < 0
        Dim ei As Integer = 0
        Dim count As Integer = 0
        ' Runs once, as in set_SECS2_msg; each failed check jumps to the log line below, so the
        ' remaining IDs stay unregistered.
        Do While True
            '// Import CEIDs
            count += 1 : ei = eq_class(eqid).set_reserved_ceid(e_rsvd_ceid.DCP_TEST_PROCESS_COMPLETE, 2UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_ceid(e_rsvd_ceid.DCP_POWER_ON, 999UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_ceid(e_rsvd_ceid.DCP_OFFLINE_TO_ONLINE, 15862UI)
            If ei < 0 Then Exit Do
            '// Import ECIDs
            count += 1 : ei = eq_class(eqid).set_reserved_ecid(e_rsvd_ecid.DCP_ALARM_ENABLE, 1UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_ecid(e_rsvd_ecid.DCP_CLOCK_TYPE, 2UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_ecid(e_rsvd_ecid.DCP_PRODUCTION_STATUS, 512UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_ecid(e_rsvd_ecid.DCP_RECIPE_SOURCE, 513UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_ecid(e_rsvd_ecid.DCP_PACKAGE_TYPE_OF_PPID, 4UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_ecid(e_rsvd_ecid.DCP_CHAMBER_STATUS, 7UI)
            If ei < 0 Then Exit Do
            '// Import SVIDs
            count += 1 : ei = eq_class(eqid).set_reserved_svid(e_rsvd_svid.DCP_CLOCK, 8192UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_svid(e_rsvd_svid.DCP_SW_VERSION, 8193UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_svid(e_rsvd_svid.DCP_RECIPE_TABLE, 823UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_svid(e_rsvd_svid.DCP_MATERIAL_STATUS, 8233UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_svid(e_rsvd_svid.DCP_NORMAL_LIST, 8232UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_svid(e_rsvd_svid.DCP_NORMAL_LIST_RECIPE, 824UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_svid(e_rsvd_svid.DCP_PROCESS_TIME_AVE, 8234UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_svid(e_rsvd_svid.DCP_TM_PRESSURE, 8250UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_svid(e_rsvd_svid.DCP_SYSTEM_TIME_NANO, 8251UI)
            If ei < 0 Then Exit Do
            count += 1 : ei = eq_class(eqid).set_reserved_svid(e_rsvd_svid.DCP_SVID_VALID_DATA, 8252UI)
            If ei < 0 Then Exit Do
            '/////////////////////////////////////////////////////////////////////////
            count += 1 : ei = eq_class(eqid).set_reserved_svid(e_rsvd_svid.SVID_300_COMPONENT_UPTIME, 8253UI)
            '//////////////////////////////////////////////////////////////////////////
            Exit Do
        Loop
        ' The same final code is logged and returned, so the log line always matches what the
        ' caller sees.
        fm.OutLog(" * set_reserved_variable() end ei=" + ei.ToString)
        Return ei
    End Function
End Class
Class class_wp_ope
    ''' <summary>
    ''' These shared fields hold one set of wp workers and one monitor form for the whole process;
    ''' stop_WP uses f_WpLoad as the sign that start_WP has run.
    ''' </summary>
    Public Shared f_WpLoad As WpLoad = Nothing
    Public Shared f_WpProc As WpProc = Nothing
    Public Shared f_WpUnload As WpUnload = Nothing
    Public Shared f_monitor As formMonitor = Nothing
    ''' <summary>
    ''' The order matters: lamps, then the end-reservation reset, then the monitor form, then the
    ''' modes, then the three workers, and last the first load request. Each worker is created and
    ''' started before the next one is built.
    ''' </summary>
    Public Shared Sub start_WP(ByVal fm As formMain, ByVal eng_class As ObdeLia.DshEngine)
        Dim hWnd As IntPtr = fm.Handle
        ' Each lamp message goes to the main form with both parameters 0 before any worker starts.
        WinAPI.SendMessage(hWnd, wm_msg.WM_load_lamp, 0, 0)
        WinAPI.SendMessage(hWnd, wm_msg.WM_proc_lamp, 0, 0)
        WinAPI.SendMessage(hWnd, wm_msg.WM_unload_lamp, 0, 0)

        '------------------------------------------------------------------------------------------------------
        ' reset wp end reservation---------------------------------------------
        DshWpInfo.reset_end_reservation()
        '----------------------------------------------------------------------------------------------
        ' initial monitor form---------------------------------------------
        If f_monitor Is Nothing Then
            f_monitor = New formMonitor
            fm.set_form_prop(f_monitor)
            f_monitor.Show(fm)
            class_form_info.set_form_info(0, 19, f_monitor)
        End If
        '----------------------------------------------------------------------------------------------
        init_control_access()
        '// Create wp instances
        f_WpLoad = New WpLoad()
        '// Start load wp thread
        f_WpLoad.start_load()
        '-----------------------------------------------------------------------------------------------------
        '// Create instance
        f_WpProc = New WpProc()
        '// Start process wp thread
        f_WpProc.start_proc()
        '-----------------------------------------------------------------------------------------------------
        '// Create wp instances
        f_WpUnload = New WpUnload()
        '// Start unload wp thread
        f_WpUnload.start_unload()
        '--------------------------------------------------------------------------------------------------------
        Thread.Sleep(10)
        ' Queues REQ_LOAD for the load wp with zero parameters. The message is queued before
        ' trigEvent is set on the next line, so it is already waiting when the load thread is
        ' signalled.
        DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_LOAD, 0, 0, IntPtr.Zero, IntPtr.Zero)
        '//trig load wp_msg to check wp init state
        f_WpLoad.trigEvent.Set()
    End Sub
    ''' <summary>
    ''' Sets both modes to the fixed value 1 in three places: DshWpInfo, the matching SVs and the
    ''' monitor form. A change to either mode must be made in all three so they stay consistent.
    ''' </summary>
    Private Shared Sub init_control_access()
        '==================================================================================
        '//init control mode ( S2F41/42 read control mode ) 
        'e_offhost 0x01
        Dim control_mode As Integer = 1
        DshWpInfo.set_control_mode(control_mode)
        ' One DshSV object is reused. set_id changes which SV the next set_value writes, so 8235
        ' gets the control mode and 8221 and 8222 both get the access mode; the object is disposed
        ' once, after the last write.
        Dim sv As New ObdeLia.DshSV(8235UI)
        sv.set_value(control_mode)
        ' Reads f_monitor.Handle, which throws if f_monitor is Nothing; this is why start_WP
        ' creates the form first.
        WinAPI.SendMessage(f_monitor.Handle, wm_msg.WM_control, control_mode, 0)
        '==================================================================================
        '//init access mode ( S2F43 read access mode )
        'e_all_equipment_concurrent_access = 0x01
        Dim access_mode As Integer = 1
        ' The access mode is stored in DshWpInfo before it is written to the two SVs, the same
        ' order used for the control mode above.
        DshWpInfo.set_access_mode(access_mode)
        sv.set_id(8221UI)
        sv.set_value(access_mode)
        sv.set_id(8222UI)
        sv.set_value(access_mode)
        WinAPI.SendMessage(f_monitor.Handle, wm_msg.WM_access, access_mode, 0)
        sv.Dispose()
    End Sub
    ''' <summary>
    ''' Does nothing if start_WP has never run. Otherwise it calls each worker's stop method and
    ''' then queues REQ_STOP for the load, process and unload wp in that order.
    ''' </summary>
    Public Shared Sub stop_WP(ByVal fm As formMain, ByVal eng_class As ObdeLia.DshEngine)
        ' Only f_WpLoad is tested. start_WP assigns f_WpProc and f_WpUnload right after it, so the
        ' code treats all three as present together.
        If f_WpLoad IsNot Nothing Then
            f_WpLoad.stop_load()
            f_WpProc.stop_proc()
            f_WpUnload.stop_unload()
            ' The shared fields keep their instances after stopping, so a later start_WP replaces
            ' them with new objects. The monitor form stays open.
            DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_STOP, 0, 0, IntPtr.Zero, IntPtr.Zero)
            DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_STOP, 0, 0, IntPtr.Zero, IntPtr.Zero)
            DshWpInfo.send_wp_msg(DshWpInfo.ATTR_UNLOAD, DshWpInfo.REQ_STOP, 0, 0, IntPtr.Zero, IntPtr.Zero)
        End If
    End Sub
End Class

Public Class DshLog
    ' use h to store callback window handle
    Public Shared h As IntPtr
    Private Shared syncObject As New Object
    ''' <summary>
    ''' When dbg is 1, log returns at once and nothing is sent; any other value lets logging
    ''' proceed.
    ''' </summary>
    Public Shared dbg As Integer = 0
    Public Shared dbg_N As Integer = 0
    ' output log string
    Public Shared Sub init_log(ByVal lh As IntPtr)
        h = lh
    End Sub
    Public Shared Sub log(ByVal str As String)
        If dbg = 1 Then Exit Sub
        '----------------------
        Try
            ' Copies the string into unmanaged ANSI memory and passes the pointer as the message's
            ' wParam. The buffer is freed as soon as the send returns, so the receiving window can
            ' use the pointer only while it handles WM_log.
            Dim tosend As IntPtr = Marshal.StringToCoTaskMemAnsi(str)
            ObdeLia.dsh_lib.SendMessage(h, wm_msg.WM_log, tosend, 0)
            Marshal.FreeCoTaskMem(tosend)
        Finally
        End Try

    End Sub
End Class
Class disp_alarm
    ''' <summary>
    ''' Each display class has its own copy of this helper; each one adds vbLf to every line before
    ''' handing it to DshLog.log.
    ''' </summary>
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub
    Public Shared Sub disp_S5F1(ByRef info As ObdeLia.DshAlarm)
        OutLog("----- DshAlarm Class Information -----")
        OutLog(" alid = " + CStr(info.alid) + " " + info.name)
        OutLog(" on_off= " + info.on_off.ToString)
        ' Formats the code as two or more lowercase hex digits: alcd 5 prints "0x05" and 200
        ' prints "0xc8".
        OutLog(" alcd = 0x" + info.alcd.ToString("x2"))
        OutLog(" altx = " + info.altx)
        OutLog("")
    End Sub
    Public Shared Sub disp_DshAlarmList(ByRef info As ObdeLia.PrilavelAlarmList)
        OutLog("----- DshAlarmList Class Information -----")
        OutLog(" count = " + info.count.ToString)
        ' The loop bound is count - 1, so when count is 0 the loop runs For 0 To -1 and prints no
        ' entries, only the header and count lines.
        Dim count As Integer = info.count - 1, i As Integer = 0
        For i = 0 To count
            OutLog(" " + i.ToString + ". alcd = 0x" + info.list(i).alcd.ToString("x2"))
            OutLog(" alid = " + info.list(i).alid.ToString + " ")
            OutLog(" altx = " + info.list(i).altx)
        Next
        OutLog("")
    End Sub
End Class
Class disp_car_act_info
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub
    ''' <summary>
    ''' Prints the carrier action, the carrier id, then one block per attribute. Each block shows
    ''' the attrid and the single field that its attr_index selects.
    ''' </summary>
    Public Shared Sub disp_DshCardAction(ByRef info As ObdeLia.PrilavelCarAction)
        OutLog("----- DshCarAction Class Information -----")
        OutLog(" action = " + info.caction)
        OutLog(" carid = " + info.carid)
        OutLog(" attr count= " + info.count.ToString)
        Dim count As Integer = info.count - 1, i As Integer = 0, j As Integer = 0, k As Integer = 0
        For i = 0 To count
            OutLog(" " + i.ToString + ". attrid = " + info.list(i).attrid)
            ' Only the field matching attr_index is printed. An index not listed here prints just
            ' the attrid line, with no value.
            Select Case info.list(i).attr_index
                Case e_attr_index.OBJTYPE
                    OutLog(" objtype = " + info.list(i).objtype)
                Case e_attr_index.OBJID
                    OutLog(" objid = " + info.list(i).objid)
                Case e_attr_index.CAPACITY
                    OutLog(" capacity = " + info.list(i).capacity.ToString)
                Case e_attr_index.CAR_ACC_STATUS
                    OutLog(" access_status = " + info.list(i).access_status.ToString)
                Case e_attr_index.ID_STATUS
                    OutLog(" id_status = " + info.list(i).id_status.ToString)
                Case e_attr_index.CONTENT_MAP
                    OutLog(" contentnmap ")
                    OutLog(" count = " + info.list(i).content_map.count.ToString)
                    ' lotid_list and subst_list are read with the same index j, so both must hold
                    ' at least content_map.count entries.
                    For j = 0 To info.list(i).content_map.count - 1
                        OutLog(" " + j.ToString + ". lotid = " + info.list(i).content_map.lotid_list(j))
                        OutLog(" substid = " + info.list(i).content_map.subst_list(j))
                    Next
                Case e_attr_index.LOCATION
                    OutLog(" location = " + info.list(i).location)
                Case e_attr_index.SLOT_MAP
                    OutLog(" slotmap ")
                    OutLog(" count = " + info.list(i).slot_map.count.ToString)
                    For k = 0 To info.list(i).slot_map.count - 1
                        OutLog(" " + k.ToString + ". slotid =" + info.list(i).slot_map.slotid_list(k).ToString)
                    Next
                Case e_attr_index.MAP_STATUS
                    OutLog(" map_status= " + info.list(i).map_status.ToString)
                Case e_attr_index.SUBST_COUNT
                    OutLog(" subst count= " + info.list(i).subst_count.ToString)
                Case e_attr_index.USAGE
                    OutLog(" usage = " + info.list(i).usage)
            End Select
        Next
        OutLog("")
    End Sub
End Class
Class disp_car_info
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub
    ''' <summary>
    ''' Prints the carrier's fields and then each slot through disp_slot_info, the same slot format
    ''' used by disp_car_slot.
    ''' </summary>
    Public Shared Sub disp_DshCar(ByRef info As ObdeLia.DshCar)
        OutLog("----- DshCar Class information -----")
        OutLog(" carid = " + info.carid)
        OutLog(" capacity = " + info.capacity.ToString)
        OutLog(" usage = " + info.usage)
        OutLog(" location = " + info.location)
        OutLog(" map status = " + info.map_status.ToString)
        OutLog(" acc status = " + info.acc_status.ToString)
        OutLog(" Id status = " + info.id_status.ToString)
        OutLog(" slot count = " + info.slot_count.ToString)
        ' The guard skips the slot loop when slot_count is 0 or negative, so slot_list is never
        ' read in that case.
        If info.slot_count > 0 Then
            Dim count As Integer = info.slot_count - 1, i As Integer = 0
            For i = 0 To count
                disp_slot_info(i, info.slot_list(i))
            Next
        End If
        OutLog("")
    End Sub
    ''' <summary>
    ''' Prints only the slot list of a carrier, with the same per-slot lines as disp_DshCar but
    ''' without the carrier fields.
    ''' </summary>
    Public Shared Sub disp_car_slot(ByRef info As ObdeLia.DshCar)
        OutLog("----- DshCar.slot_list Information -----")
        OutLog(" slot count = " + info.slot_count.ToString)
        If info.slot_count > 0 Then
            Dim count As Integer = info.slot_count - 1, i As Integer = 0
            For i = 0 To count
                disp_slot_info(i, info.slot_list(i))
            Next
        End If
        OutLog("")
    End Sub
    ''' <summary>
    ''' i is the slot's position in slot_list, shown before the entry; info.id is the slot id stored
    ''' in the entry itself.
    ''' </summary>
    Public Shared Sub disp_slot_info(ByVal i As Integer, ByRef info As ObdeLia.PrilavelCarSlot)
        OutLog(" " + ObdeLia.DshLib.LeftPad(i.ToString, 2) + ". slotid = " + info.id.ToString)
        OutLog(" mid = " + info.mid)
        OutLog(" substid = " + info.substid)
        OutLog(" location = " + info.location)
    End Sub
End Class
Class disp_ce_info
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str + vbLf)
    End Sub
    ''' <summary>
    ''' Prints a collection event, then each of its reports and each report's values through
    ''' disp_DshV_Value at nesting level 0. Reports and values are numbered from 0.
    ''' </summary>
    Public Shared Sub disp_DshCeContent(ByVal eqid As Integer, ByRef info As ObdeLia.PrilavelCeContent)
        OutLog("----- DshCeContent Class Information-----")
        ' A DshCE is built from eqid and ceid to supply the event name printed next to the number.
        Dim e As New ObdeLia.DshCE(eqid, info.ceid)
        OutLog(" ceid = " + info.ceid.ToString + " " + e.name)
        Dim count2 As Integer = 0, count3 As Integer = 0, j As Integer = 0, i As Integer = 0
        ' When the main form's S6F11 display mode is 0, only the header and ceid lines are
        ' printed, and the reports are skipped. formid.fm must already refer to the main form.
        If formid.fm.get_s6f11_disp_mode = 0 Then Exit Sub
        count2 = info.count
        OutLog(" rp count = " + count2.ToString)
        If count2 > 0 Then
            For j = 0 To count2 - 1
                ' A DshReport is created for each report id to print the report's name next to it.
                Dim r As New ObdeLia.DshReport(eqid, info.rp_list(j).rpid)
                OutLog(" " + j.ToString + ". " + info.rp_list(j).rpid.ToString + " " + r.name)
                count3 = info.rp_list(j).count
                OutLog(" v_count = " + count3.ToString)
                If count3 > 0 Then
                    For i = 0 To count3 - 1
                        Dim v_list As ObdeLia.PrilavelV_Value = info.rp_list(j).v_list(i)
                        ' Each value starts at level 0, so the top-level values are not indented;
                        ' nested list items are indented by the recursion.
                        disp_DshV_Value(eqid, v_list, i, 0)
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Prints one report's id and name, then its values at level 0, in the same format
    ''' disp_DshCeContent uses for each report.
    ''' </summary>
    Public Shared Sub disp_DshRpContent(ByVal eqid As Integer, ByRef info As ObdeLia.PrilavelRpContent)
        OutLog("----- DshRpContent Class Information-----")
        Dim count As Integer = 0, i As Integer = 0
        Dim r As New ObdeLia.DshReport(eqid, info.rpid)
        OutLog(" rpid = " + info.rpid.ToString + " " + r.name)
        count = info.count
        OutLog(" v count = " + count.ToString)
        If count > 0 Then
            For i = 0 To count - 1
                Dim v_list As ObdeLia.PrilavelV_Value = info.v_list(i)
                disp_DshV_Value(eqid, v_list, i, 0)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Prints one value and recurses into list values. lvl sets the indentation, and i is the
    ''' value's index within its parent.
    ''' </summary>
    Public Shared Sub disp_DshV_Value(ByVal eqid As Integer, ByRef info As ObdeLia.PrilavelV_Value, ByVal i As Integer, ByVal lvl As Integer)
        Dim v As New ObdeLia.DshV(eqid, info.vid), j As Integer = 0, value As String = ""
        ' Adds three spaces per nesting level: at lvl 2, value becomes six spaces, and every line
        ' of that item starts with them.
        For j = 0 To lvl - 1
            value = "   " + value
        Next
        OutLog(value + "    " + i.ToString + ". vid =" + info.vid.ToString + "  " + v.name)
        OutLog(value + "       format = " + info.format.ToString)
        OutLog(value + "       size   = " + info.size.ToString)
        ' Format 0 is treated as a list, so each child in v_L_list is printed at lvl + 1. For
        ' example, a list of two items at level 0 prints its own three lines, then children 0 and
        ' 1, each indented by three more spaces.
        If info.format = 0 Then
            Dim count As Integer = info.count, j2 As Integer = 0
            For j2 = 0 To count - 1
                disp_DshV_Value(eqid, info.v_L_list.list(j2), j2, lvl + 1)
            Next
        Else
            ' A non-list value is turned into text from the raw value pointer, using its format
            ' and size; this result is the only value line printed for that item.
            Dim v1 As String = ObdeLia.DshLib.DshPtrToFmtDataString(info.value, info.format, info.size)
            OutLog(value + "       v value= " + v1)
        End If
    End Sub
End Class
