''' <summary>
''' Defines the shared vocabulary of the WP simulation: window-message codes, Win32 imports for
''' messages, mutexes, events and memory copies, and the ceid transition tables that advance the
''' load, process and unload stages. Three setup routines each fill a 64-row table ended by a zero
''' ceid. A scan routine takes an incoming ceid, finds the row for its stage's current state (held
''' in DshWpInfo) and moves that state on. The setup routines must run before scanning, and a scan
''' does nothing while its worker's active_flag is 0.
''' </summary>
Public Class wm_msg

    ''' <summary>
    ''' Codes from 3000 up lie inside the Win32 application-private message range (WM_USER,
    ''' &amp;H400, to &amp;H7FFF), so they cannot clash with system-defined window messages.
    ''' </summary>
    Public Const WM_pass_info = &HBB8 '3000
    Public Const WM_log = &HBB9 '3001
    Public Const WM_trace_log = &HBBA '3002

    Public Const WM_hsms_state = &HBBB '3003
    Public Const WM_comm_state = &HBBC  '3004
    Public Const WM_s6f11_count = &HBBD   '3005
    Public Const WM_bump_ceid_index = &HBBE   '3006
    Public Const WM_s5f1_count = &HBBF   '3007
    Public Const WM_bump_alid_index = &HBC0    '3008
    Public Const WM_btn = &HBC1   '3009
    Public Const WM_load_state = &HBC2     '3010
    Public Const WM_proc_state = &HBC3   '3011
    Public Const WM_unload_state = &HBC4   '3012
    Public Const WM_wp_end = &HBC5  '3013
    ''' <summary>
    ''' These three equal 3020-3022. They share values with WM_btnLoad, WM_btnLoadEnd and
    ''' WM_btnVerifyId below, so a receiver cannot tell them apart by number alone.
    ''' </summary>
    Public Const WM_load_lamp = &HBCC
    Public Const WM_proc_lamp = &HBCD
    Public Const WM_unload_lamp = &HBCE

    ''' <summary>
    ''' This group restarts at 3000 and overlaps the first group value for value: WM_init =
    ''' WM_pass_info = 3000 and WM_state = WM_hsms_state = 3003. A code is meaningful only to a
    ''' window that expects this group; 3017 is unused.
    ''' </summary>
    Public Const WM_init = &HBB8   '3000
    Public Const WM_dir = &HBB9   '3001
    Public Const WM_proc_info = &HBBA   '3002
    Public Const WM_state = &HBBB     '3003
    Public Const WM_wp_count = &HBBC   '3004
    Public Const WM_lamp_set = &HBBD   '3005
    Public Const WM_cycle_time = &HBBE   '3006
    Public Const WM_carid = &HBBF   '3007
    Public Const WM_rcpid = &HBC0    '3008
    Public Const WM_prjid = &HBC1   '3009
    Public Const WM_cjid = &HBC2     '3010
    Public Const WM_usage = &HBC3   '3011
    Public Const WM_location = &HBC4   '3012
    Public Const WM_control = &HBC5   '3013
    Public Const WM_access = &HBC6   '3014
    Public Const WM_term_msg = &HBC7   '3015
    Public Const WM_alarm = &HBC8  '3016
    Public Const WM_refresh = &HBCA '3018
    Public Const WM_dgv_tab = &HBCB   '3019

    Public Const WM_btnLoad = &HBCC     '3020
    Public Const WM_btnLoadEnd = &HBCD   '3021
    Public Const WM_btnVerifyId = &HBCE   '3022
    Public Const WM_btnOpenFoup = &HBCF   '3023
    Public Const WM_btnSlotMap = &HBD0   '3024
    Public Const WM_btnProcStart = &HBD1     '3025
    Public Const WM_btnProcEnd = &HBD2   '3026
    Public Const WM_btnCloseFoup = &HBD3   '3027
    Public Const WM_btnUnload = &HBD4   '3028
    Public Const WM_btnResetAll = &HBD5 '3029

    Public Const WM_txtPt = &HBD6 '3030
    Public Const WM_txtDock = &HBD7 '3031
    Public Const WM_txtWork = &HBD8 '3032


End Class


''' <summary>
''' Declare Auto picks the ANSI or Unicode entry point at run time, while the plain Declare lines
''' marshal strings as ANSI, matching their explicit A aliases.
''' </summary>
Public Class WinAPI
    ''' <summary>
    ''' SendMessage returns only after the target window has handled the message. The four overloads
    ''' differ only in whether wp and lp are Integer or IntPtr, so each slot can carry either a
    ''' plain number or a pointer or handle.
    ''' </summary>
    Public Declare Auto Function SendMessage Lib "USER32.dll" _
    (ByVal hWnd As IntPtr, ByVal msg As Integer, _
    ByVal wp As Integer, ByVal lp As Integer) As IntPtr

    Public Declare Auto Function SendMessage Lib "USER32.dll" _
   (ByVal hWnd As IntPtr, ByVal msg As Integer, _
   ByVal wp As IntPtr, ByVal lp As Integer) As IntPtr

    Public Declare Auto Function SendMessage Lib "USER32.dll" _
    (ByVal hWnd As IntPtr, ByVal msg As Integer, _
    ByVal wp As Integer, ByVal lp As IntPtr) As IntPtr

    Public Declare Auto Function SendMessage Lib "USER32.dll" _
   (ByVal hWnd As IntPtr, ByVal msg As Integer, _
   ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr


    ''' <summary>
    ''' The Byte() overload passes the array straight through as the name, so it must hold ANSI
    ''' bytes ending in a zero byte; the String overload leaves that conversion to the marshaller.
    ''' </summary>
    Declare Function CreateMutex Lib "kernel32.dll" _
    Alias "CreateMutexA" _
    (ByVal attr As IntPtr, ByVal own As Boolean, ByVal name() As Byte) As IntPtr

    Declare Function CreateMutex Lib "kernel32.dll" _
   Alias "CreateMutexA" _
   (ByVal attr As IntPtr, ByVal own As Boolean, ByVal name As String) As IntPtr

    ''' <summary>
    ''' security is a plain Integer where the API takes a pointer, so 0 means default security.
    ''' evt_name = IntPtr.Zero creates an unnamed event, and man_reset True keeps the event signaled
    ''' until ResetEvent.
    ''' </summary>
    Public Declare Function CreateEvent Lib "kernel32.dll" _
     Alias "CreateEventA" _
    (ByVal security As Integer, ByVal man_reset As Boolean, ByVal init_state As Boolean, ByVal evt_name As IntPtr) As IntPtr

    Declare Function SetEvent Lib "kernel32.dll" (ByVal hevent As IntPtr) As Boolean

    Declare Function ResetEvent Lib "kernel32.dll" _
       (ByVal hevent As IntPtr) As Boolean

    ''' <summary>
    ''' t is a timeout in milliseconds, and &amp;HFFFFFFFF waits forever. The result is 0 when the
    ''' object is signaled and &amp;H102 on timeout.
    ''' </summary>
    Declare Function WaitForSingleObject Lib "kernel32.dll" _
    (ByVal h As IntPtr, ByVal t As UInteger) As UInteger

    ''' <summary>
    ''' Only the thread that owns the mutex can release it; the Sub form discards the API's success
    ''' flag.
    ''' </summary>
    Declare Sub ReleaseMutex Lib "kernel32.dll" _
      (ByVal h As IntPtr)

    Declare Function CloseHandle Lib "kernel32.dll" _
      (ByVal h As IntPtr) As Boolean

    Declare Function GetLastError Lib "kernel32.dll" _
    () As Integer

    ''' <summary>
    ''' Copies inNumOfBytes bytes from inSrc to outDest and handles overlapping ranges; both
    ''' pointers must cover that many bytes.
    ''' </summary>
    Public Declare Sub CopyMemory Lib "Kernel32.Dll" Alias "RtlMoveMemory" _
       (ByVal outDest As IntPtr, _
        ByVal inSrc As IntPtr, _
        ByVal inNumOfBytes As UInt32)

End Class

''' <summary>
''' Owns the three transition tables and the scans that apply them; each stage's current state lives
''' in DshWpInfo, not here.
''' </summary>
Public Class WP_MSG
    ''' <summary>
    ''' Same values as DshWpInfo.ATTR_LOAD, ATTR_PROC and ATTR_UNLOAD.
    ''' </summary>
    Public Const XLOAD = 1
    Public Const XPROC = 2
    Public Const XUNLOAD = 3

    ''' <summary>
    ''' One transition row: when ceid arrives while the stage is in state, the stage moves to
    ''' next_state, and next_state = -1 accepts the event without moving. sub_state is -1 in every
    ''' row built here, and no scan reads it.
    ''' </summary>
    Public Structure TCE_WP_TAB
        Public ceid As UInt32
        Public state As Integer
        Public sub_state As Integer
        Public next_state As Integer
    End Structure


    ''' <summary>
    ''' A row with ceid 0 ends each table, and the scans have no other bound, so every filled table
    ''' must keep a zero-ceid row before index 64. Until its setup routine runs, row 0 is all zeros
    ''' and the scan returns 0 at once.
    ''' </summary>
    Public Shared load_ce_wp_tab(64 - 1) As TCE_WP_TAB
    Public Shared proc_ce_wp_tab(64 - 1) As TCE_WP_TAB
    Public Shared unload_ce_wp_tab(64 - 1) As TCE_WP_TAB

    ''' <summary>
    ''' Returns 1 when ceid is expected in the current load state and applies that row's next_state;
    ''' otherwise returns 0. The first row matching both ceid and state wins. Example: at
    ''' SOPE_LOAD_IDLE (100), ceid 15792 matches row 0, the state becomes SOPE_LOAD_START (1) and 1
    ''' is returned. The same ceid sent again finds no row for state 1 and returns 0.
    ''' </summary>
    Public Shared Function scan_ce_for_load(ByVal ceid As UInt32) As Integer
        Dim j As Integer
        Dim st As Integer

        ' A stopped load worker ignores every event, and the state is left untouched.
        If WpLoad.active_flag = 0 Then
            Return (0)
        End If
        st = DshWpInfo.get_load_state

        j = 0
        While (load_ce_wp_tab(j).ceid <> 0)
            If (load_ce_wp_tab(j).ceid = ceid And st = load_ce_wp_tab(j).state) Then
                ' -1 means accept without moving, so no row can set a stage to SOPE_INACTIVE,
                ' which is also -1.
                If (load_ce_wp_tab(j).next_state <> -1) Then
                    DshWpInfo.set_load_state(load_ce_wp_tab(j).next_state)
                End If
                Return (1)
            End If
            j += 1
        End While
        Return (0)
    End Function

    ''' <summary>
    ''' Same matching rules as scan_ce_for_load, applied to proc_ce_wp_tab and the process state and
    ''' gated by WpProc.active_flag.
    ''' </summary>
    Public Shared Function scan_ce_for_proc(ByVal ceid As UInt32) As Integer
        Dim j As Integer
        Dim st As Integer

        If WpProc.active_flag = 0 Then
            Return (0)
        End If
        st = DshWpInfo.get_proc_state

        j = 0
        While (proc_ce_wp_tab(j).ceid <> 0)
            If (proc_ce_wp_tab(j).ceid = ceid And st = proc_ce_wp_tab(j).state) Then
                If (proc_ce_wp_tab(j).next_state <> -1) Then
                    DshWpInfo.set_proc_state(proc_ce_wp_tab(j).next_state)
                End If
                Return (1)
            End If
            j += 1
        End While
        Return (0)
    End Function

    ''' <summary>
    ''' Same rules for unload_ce_wp_tab and the unload state, gated by WpUnload.active_flag. A ceid
    ''' listed in several tables, such as 15792, is matched by each scan against that stage's own
    ''' state.
    ''' </summary>
    Public Shared Function scan_ce_for_unload(ByVal ceid As UInt32) As Integer
        Dim j As Integer
        Dim st As Integer

        If WpUnload.active_flag = 0 Then
            Return (0)
        End If
        st = DshWpInfo.get_unload_state

        j = 0
        While (unload_ce_wp_tab(j).ceid <> 0)
            If (unload_ce_wp_tab(j).ceid = ceid And st = unload_ce_wp_tab(j).state) Then
                If (unload_ce_wp_tab(j).next_state <> -1) Then
                    DshWpInfo.set_unload_state(unload_ce_wp_tab(j).next_state)
                End If
                Return (1)
            End If
            j += 1
        End While
        Return (0)
    End Function


    ''' <summary>
    ''' Fills rows 0-10 and puts the terminator at row 11. The rows chain 100 to 1 to 2 to 3 on
    ''' ceids 15792, 15793 and 15794. The later rows resume from SOPE_PORT_ASSOCIATED, which no row
    ''' here leads to, so that state is reached only through a direct set_load_state call.
    ''' </summary>
    Public Shared Sub setup_load_ce_wp_tab()

        Dim k As Integer

        k = 0
        '15792	ControlJobStateModelChange		Triggered state change of CJ state model	
        load_ce_wp_tab(k).ceid = 15792
        load_ce_wp_tab(k).state = DshWpInfo.SOPE_LOAD_IDLE
        load_ce_wp_tab(k).sub_state = -1
        load_ce_wp_tab(k).next_state = DshWpInfo.SOPE_LOAD_START
        k += 1

        '15793	ControlJobSelectedEvent		Notification of CJ selected for processing	
        load_ce_wp_tab(k).ceid = 15793
        load_ce_wp_tab(k).state = DshWpInfo.SOPE_LOAD_START
        load_ce_wp_tab(k).sub_state = -1
        load_ce_wp_tab(k).next_state = DshWpInfo.SOPE_LOAD_END
        k += 1

        '15794	PortTransferStateChange		Notification of Change in Transfer Status for the Port [Note:  the transition of port status from UnknownAccess to either ReadyToUnload or ReadyToLoad is accomplished through the InitialAccessConfirmation service.]	
        load_ce_wp_tab(k).ceid = 15794
        ' At SOPE_READ_CARID the event is accepted without a state change.
        load_ce_wp_tab(k).state = DshWpInfo.SOPE_READ_CARID
        load_ce_wp_tab(k).sub_state = -1
        load_ce_wp_tab(k).next_state = -1
        k += 1

        ' The four 15794 rows carry four different states, so their order cannot change which one
        ' matches.
        load_ce_wp_tab(k).ceid = 15794
        load_ce_wp_tab(k).state = DshWpInfo.SOPE_LOAD_END
        load_ce_wp_tab(k).sub_state = -1
        load_ce_wp_tab(k).next_state = DshWpInfo.SOPE_READ_CARID
        k += 1

        load_ce_wp_tab(k).ceid = 15794
        load_ce_wp_tab(k).state = DshWpInfo.SOPE_READ_SLOTMAP
        load_ce_wp_tab(k).sub_state = -1
        load_ce_wp_tab(k).next_state = -1
        k += 1

        '15795	CarrierIDReadComplete		CarrierInfo data is collected, verified and available for review
        '15795	CarrierIDReadComplete	load=on		CarrierInfo data is collected, verified and available for review	
        load_ce_wp_tab(k).ceid = 15795
        ' 15795 and 15800 both lead from SOPE_PORT_ASSOCIATED (4) to SOPE_ID_VERIFY_END (5). 15796
        ' at the same state is accepted but leaves it at 4.
        load_ce_wp_tab(k).state = DshWpInfo.SOPE_PORT_ASSOCIATED
        load_ce_wp_tab(k).sub_state = -1
        load_ce_wp_tab(k).next_state = DshWpInfo.SOPE_ID_VERIFY_END
        k += 1

        '15796	CarrierIDReadFail		CarrierInfo data is collected, verified and available for review	
        load_ce_wp_tab(k).ceid = 15796
        load_ce_wp_tab(k).state = DshWpInfo.SOPE_PORT_ASSOCIATED
        load_ce_wp_tab(k).sub_state = -1
        load_ce_wp_tab(k).next_state = -1
        k += 1

        '15800	CarrierIDStatusVerificationOK		CarrierInfo data is collected, verified and available for review	
        load_ce_wp_tab(k).ceid = 15800
        load_ce_wp_tab(k).state = DshWpInfo.SOPE_PORT_ASSOCIATED
        load_ce_wp_tab(k).sub_state = -1
        load_ce_wp_tab(k).next_state = DshWpInfo.SOPE_ID_VERIFY_END
        k += 1

        '15797	CarrierIDStatusVerificationFail		OK to ReCreate Carrier or to request ADD or SUBTRACT [This reason code may help the host eliminate steps in recipe select.]	
        load_ce_wp_tab(k).ceid = 15797
        ' 15797 moves 5 to 6 (SOPE_OPEN_FOUP). Then 15794 moves 6 to 7 and 15798 moves 7 to 8, the
        ' last load state this table reaches.
        load_ce_wp_tab(k).state = DshWpInfo.SOPE_ID_VERIFY_END
        load_ce_wp_tab(k).sub_state = -1
        load_ce_wp_tab(k).next_state = DshWpInfo.SOPE_OPEN_FOUP
        k += 1

        '15794	PortTransferStateChange	2-	Notification of Change in Transfer Status for the Port [Note:  the transition of port status from UnknownAccess to either ReadyToUnload or ReadyToLoad is accomplished through the InitialAccessConfirmation service.]	
        load_ce_wp_tab(k).ceid = 15794
        load_ce_wp_tab(k).state = DshWpInfo.SOPE_OPEN_FOUP
        load_ce_wp_tab(k).sub_state = -1
        load_ce_wp_tab(k).next_state = DshWpInfo.SOPE_READ_SLOTMAP
        k += 1

        '15798	CarrierAccessStateChange	3-   14549-	Accessing State Model 		
        load_ce_wp_tab(k).ceid = 15798
        load_ce_wp_tab(k).state = DshWpInfo.SOPE_READ_SLOTMAP
        load_ce_wp_tab(k).sub_state = -1
        load_ce_wp_tab(k).next_state = DshWpInfo.SOPE_SLOTMAP_VERIFY_END
        k += 1

        ' To add a row, insert another block above with its own k += 1; the terminator then lands
        ' one row lower.
        load_ce_wp_tab(k).ceid = 0
    End Sub

    ''' <summary>
    ''' Fills rows 0-6 and puts the terminator at row 7. The moving rows take SOPE_CJ_READY (11) to
    ''' SOPE_WAIT_FOR_PROC_START (12) on 15810. On 15826 and then 15827 they take SOPE_PROC_END (14)
    ''' to SOPE_CJ_COMPLETE (15) and then to SOPE_WAIT_FOR_CJ_DELETE (16). The other rows only
    ''' accept their event.
    ''' </summary>
    Public Shared Sub setup_proc_ce_wp_tab()

        Dim k As Integer

        k = 0
        '15801	ProcessJobStateModelChange	10-	Triggered State Change of PJ state model	PJ_QUEUED-> PJ_SETTING_UP
        proc_ce_wp_tab(k).ceid = 15801
        proc_ce_wp_tab(k).state = DshWpInfo.SOPE_WAIT_FOR_CJ
        proc_ce_wp_tab(k).sub_state = -1
        proc_ce_wp_tab(k).next_state = -1
        k += 1

        '15809	ProcessJobWaitingForExecuting	11-	PJ is reserved on EQ and in queue waiting to be fulfilled	
        proc_ce_wp_tab(k).ceid = 15809
        proc_ce_wp_tab(k).state = DshWpInfo.SOPE_CJ_READY
        proc_ce_wp_tab(k).sub_state = -1
        proc_ce_wp_tab(k).next_state = -1
        k += 1

        '15810	ProcessJobExecutingEvent		PJ has actively started to execute on processing equipment	
        proc_ce_wp_tab(k).ceid = 15810
        ' 15809 and 15810 share SOPE_CJ_READY, but only 15810 moves the state on.
        proc_ce_wp_tab(k).state = DshWpInfo.SOPE_CJ_READY
        proc_ce_wp_tab(k).sub_state = -1
        proc_ce_wp_tab(k).next_state = DshWpInfo.SOPE_WAIT_FOR_PROC_START
        k += 1

        '15817	ProcessJobStoppedEvent	12-	PJ is stopped by host request.	
        proc_ce_wp_tab(k).ceid = 15817
        proc_ce_wp_tab(k).state = DshWpInfo.SOPE_WAIT_FOR_PROC_END
        proc_ce_wp_tab(k).sub_state = -1
        proc_ce_wp_tab(k).next_state = -1
        k += 1

        '15825	ProcessStartEvent	13-	processing is started on this wafer/substrate	
        proc_ce_wp_tab(k).ceid = 15825
        ' next_state equals state, so 15825 is accepted repeatedly at SOPE_PROC_END without
        ' moving; the stage leaves 14 only on 15826.
        proc_ce_wp_tab(k).state = DshWpInfo.SOPE_PROC_END
        proc_ce_wp_tab(k).sub_state = -1
        proc_ce_wp_tab(k).next_state = DshWpInfo.SOPE_PROC_END
        k += 1

        '15826	ProcessEndEvent		processing is completed on this wafer/substrate	
        proc_ce_wp_tab(k).ceid = 15826
        proc_ce_wp_tab(k).state = DshWpInfo.SOPE_PROC_END
        proc_ce_wp_tab(k).sub_state = -1
        proc_ce_wp_tab(k).next_state = DshWpInfo.SOPE_CJ_COMPLETE
        k += 1

        '15827	ProcessJobComplete	14-	PJ finishes successfully on a piece.	
        proc_ce_wp_tab(k).ceid = 15827
        proc_ce_wp_tab(k).state = DshWpInfo.SOPE_CJ_COMPLETE
        proc_ce_wp_tab(k).sub_state = -1
        proc_ce_wp_tab(k).next_state = DshWpInfo.SOPE_WAIT_FOR_CJ_DELETE
        k += 1

        proc_ce_wp_tab(k).ceid = 0

    End Sub

    ''' <summary>
    ''' Fills rows 0-2 and puts the terminator at row 3, chaining SOPE_UNLOAD_IDLE (102) to 17, 18
    ''' and 19 on 15828, 15792 and 15861.
    ''' </summary>
    Public Shared Sub setup_unload_ce_wp_tab()

        Dim k As Integer

        k = 0
        '15828	ControlJobCompleteEvent	15-	=> completeCarrier	
        unload_ce_wp_tab(k).ceid = 15828
        unload_ce_wp_tab(k).state = DshWpInfo.SOPE_UNLOAD_IDLE
        unload_ce_wp_tab(k).sub_state = -1
        unload_ce_wp_tab(k).next_state = DshWpInfo.SOPE_CLOSE_FOUP
        k += 1

        '15792	ControlJobStateModelChange	16-		
        unload_ce_wp_tab(k).ceid = 15792
        unload_ce_wp_tab(k).state = DshWpInfo.SOPE_CLOSE_FOUP
        unload_ce_wp_tab(k).sub_state = -1
        unload_ce_wp_tab(k).next_state = DshWpInfo.SOPE_UNLOAD_START
        k += 1

        '15861	StartLocationCarrierCompleteEvent	17-		
        unload_ce_wp_tab(k).ceid = 15861
        unload_ce_wp_tab(k).state = DshWpInfo.SOPE_UNLOAD_START
        unload_ce_wp_tab(k).sub_state = -1
        unload_ce_wp_tab(k).next_state = DshWpInfo.SOPE_UNLOAD_END
        k += 1

        unload_ce_wp_tab(k).ceid = 0

    End Sub

End Class
