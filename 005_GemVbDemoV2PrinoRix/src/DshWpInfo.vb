''' <summary>
''' Keeps the shared state of the WP simulation in Shared fields, read and written through small
''' get/set pairs. This covers the load, process and unload states advanced by the WP_MSG scans, the
''' IDs and carrier values in use, counters and modes. send_wp_msg packs a DSH_WP_MSG into unmanaged
''' memory, queues it to the load, process or unload worker and wakes that worker through its event;
''' wp_func.wait_msg later unpacks and frees it. setup_job_info loads the job list once and caches
''' the count.
''' </summary>
Public Class DshWpInfo

    ''' <summary>
    ''' -1 is also the no-change marker in the transition tables. After init_WP_state, a stage
    ''' leaves SOPE_INACTIVE only through a direct set_*_state call.
    ''' </summary>
    Public Const SOPE_INACTIVE = -1
    ''' <summary>
    ''' The idle states sit at 100-102, outside the 0-19 step sequence. SOPE_WAIT_FOR_RCP below also
    ''' equals 101, the same as SOPE_PROC_IDLE.
    ''' </summary>
    Public Const SOPE_LOAD_IDLE = 100
    Public Const SOPE_PROC_IDLE = 101
    Public Const SOPE_UNLOAD_IDLE = 102

    Public Const SOPE_IDLE = 0
    Public Const SOPE_LOAD_START = 1
    Public Const SOPE_LOAD_END = 2
    Public Const SOPE_READ_CARID = 3
    Public Const SOPE_PORT_ASSOCIATED = 4
    Public Const SOPE_ID_VERIFY_END = 5
    Public Const SOPE_OPEN_FOUP = 6
    Public Const SOPE_READ_SLOTMAP = 7
    Public Const SOPE_SLOTMAP_VERIFY_END = 8
    Public Const SOPE_WAIT_FOR_RCP = 101
    ''' <summary>
    ''' Some step names share a value: SOPE_PPID_READY = SOPE_WAIT_FOR_PRJ = 9, SOPE_PRJ_READY =
    ''' SOPE_WAIT_FOR_CJ = 10, and SOPE_PROC_END = SOPE_PRJ_COMPLETE = 14. A table row keyed on one
    ''' name therefore also matches the other.
    ''' </summary>
    Public Const SOPE_PPID_READY = 9
    Public Const SOPE_WAIT_FOR_PRJ = 9
    Public Const SOPE_PRJ_READY = 10
    Public Const SOPE_WAIT_FOR_CJ = 10
    Public Const SOPE_CJ_READY = 11
    Public Const SOPE_WAIT_FOR_PROC_START = 12
    Public Const SOPE_WAIT_FOR_PROC_END = 13
    Public Const SOPE_PROC_END = 14
    Public Const SOPE_PRJ_COMPLETE = 14
    Public Const SOPE_CJ_COMPLETE = 15
    Public Const SOPE_WAIT_FOR_CJ_DELETE = 16
    Public Const SOPE_CLOSE_FOUP = 17
    Public Const SOPE_UNLOAD_START = 18
    Public Const SOPE_UNLOAD_END = 19

    ''' <summary>
    ''' Selects the target queue in send_wp_msg; any other value queues nothing.
    ''' </summary>
    Public Const ATTR_LOAD = 1
    Public Const ATTR_PROC = 2
    Public Const ATTR_UNLOAD = 3

    ''' <summary>
    ''' These are the targets of send_wp_msg. Each must be assigned before the first message for its
    ''' attr is sent, or the call fails on Nothing.
    ''' </summary>
    Public Shared wp_load As WpLoad
    Public Shared wp_proc As WpProc
    Public Shared wp_unload As WpUnload
    Public Shared wp_monitor As formMonitor

    Public Shared wp_complete_count As Integer
    Public Shared wp_end_reservation As Integer

    Public Shared carid As String = ""
    Public Shared rcpid As String = ""
    Public Shared prjid As String = ""
    Public Shared cjid As String = ""
    Public Shared usage As String = ""
    Public Shared location As String = ""

    Public Shared active_port As Integer = 1
    Public Shared eqid As Integer = 1


    Private Shared control_mode As Integer
    Private Shared access_mode As Integer

    Public Shared v_transfer_status As Integer
    Public Shared v_portid As Integer
    Public Shared v_carid As String
    Public Shared v_load_carid_status As Integer
    Public Shared v_slotmap_status As Integer

    Public Shared v_slot_count As Integer
    Public Shared v_subst_count As Integer
    Public Shared v_location As String
    Public Shared v_usage As String
    Public Shared v_association_status As Integer
    Public Shared v_access_status As Integer

    Public Shared v_rcpid As String
    Public Shared v_prjid As String
    Public Shared v_cjid As String

    Public Shared job_count As Integer = 0
    Public Shared job_index As Integer = 0
    Private Shared job_setup_flag As Integer = 0

    ''' <summary>
    ''' These are private, so stage states change only through set_load_state and its siblings,
    ''' including the calls made by the WP_MSG scans.
    ''' </summary>
    Private Shared load_state As Integer
    Private Shared proc_state As Integer
    Private Shared unload_state As Integer
    Private Shared monitor_state As Integer

    Public Const REQ_MSG_START = 1

    ''' <summary>
    ''' Stream goes in the high byte and function in the low byte. For example, S6F11 = 6 * 256 + 11
    ''' = 1547 = &amp;H60B.
    ''' </summary>
    Public Const REQ_MSG_S1F15 = &H10F   '(1 << 8) + 15     ''271

    Public Const REQ_MSG_S1F17 = &H111     ''273  '(1 << 8) + 17

    Public Const REQ_MSG_S3F17 = &H311   ''785   '(3 << 8) + 17
    Public Const REQ_MSG_S3F23 = &H317   ''791  '(3 << 8) + 23

    Public Const REQ_MSG_S15F13 = &HF0D   '(15 << 8) + 13
    Public Const REQ_MSG_S16F11 = &H100B '(16 << 8) + 11

    Public Const REQ_MSG_S14F9 = &HE09  '14F9
    Public Const REQ_MSG_S14F11 = &HE0B  '14F11

    Public Const REQ_MSG_S6F11 = &H60B  '60B  '(6 << 8) + 11
    Public Const RSP_MSG_S6F12 = &H60C  '60C   '(6 << 8) + 12

    ''' <summary>
    ''' Codes from &amp;H8000 up lie above (stream &lt;&lt; 8) + function for any stream below 128,
    ''' so they cannot collide with the SECS codes above.
    ''' </summary>
    Public Const REQ_LOAD = &H8000
    Public Const REQ_PROC = &H8001
    Public Const REQ_UNLOAD = &H8002
    Public Const REQ_STOP = &HFFFE
    Public Const REQ_ERR_STOP = &HFFFF


    ''' <summary>
    ''' This is the record that send_wp_msg marshals into unmanaged memory and wp_func.wait_msg
    ''' copies back. para2 and para3 are pointer-sized, so the record's byte size follows the
    ''' process bitness.
    ''' </summary>
    Public Structure DSH_WP_MSG
        Public code As Integer
        Public end_status As Integer
        Public para1 As Integer
        Public para2 As IntPtr
        Public para3 As IntPtr
    End Structure

    ''' <summary>
    ''' Fails with a NullReferenceException if wp_monitor has not been assigned.
    ''' </summary>
    Public Shared Function get_monitor_handle() As IntPtr
        Return (wp_monitor.Handle)
    End Function

    Public Shared Sub bump_wp_count()
        wp_complete_count += 1
    End Sub

    Public Shared Function get_wp_count() As Integer
        Return (wp_complete_count)
    End Function

    Public Shared Sub set_carid(ByVal cid As String)
        carid = cid
    End Sub
    Public Shared Function get_carid() As String
        Return (carid)
    End Function

    Public Shared Sub set_rcpid(ByVal rid As String)
        rcpid = rid
    End Sub
    Public Shared Function get_rcpid() As String
        Return (rcpid)
    End Function
    Public Shared Sub set_prjid(ByVal pid As String)
        prjid = pid
    End Sub
    Public Shared Function get_prjid() As String
        Return (prjid)
    End Function

    Public Shared Sub set_cjid(ByVal cid As String)
        cjid = cid
    End Sub
    Public Shared Function get_cjid() As String
        Return (cjid)
    End Function

    Public Shared Sub set_usage(ByVal usg As String)
        usage = usg
    End Sub

    Public Shared Function get_usage() As String
        Return (usage)
    End Function

    Public Shared Sub set_location(ByVal loc As String)
        location = loc
    End Sub

    Public Shared Function get_location() As String
        Return (location)
    End Function

    Public Shared Sub set_port(ByVal ptn As Integer)
        active_port = ptn

    End Sub

    Public Shared Function get_port() As Integer
        Return (active_port)
    End Function

    Public Shared Sub reset_end_reservation()
        wp_end_reservation = 0
    End Sub

    Public Shared Sub set_end_reservation()
        wp_end_reservation = 1
    End Sub

    Public Shared Function get_end_reservation() As Integer
        Return wp_end_reservation
    End Function

    Public Shared Sub set_control_mode(ByVal mode As Integer)
        control_mode = mode
    End Sub

    Public Shared Function get_control_mode() As Integer
        Return control_mode
    End Function

    Public Shared Sub set_access_mode(ByVal mode As Integer)
        access_mode = mode
    End Sub
    Public Shared Function get_access_mode() As Integer
        Return access_mode
    End Function

    Public Shared Sub set_load_state(ByVal st As Integer)
        load_state = st
    End Sub

    Public Shared Sub set_proc_state(ByVal st As Integer)
        proc_state = st
    End Sub

    Public Shared Sub set_unload_state(ByVal st As Integer)
        unload_state = st
    End Sub

    Public Shared Sub set_monitor_state(ByVal st As Integer)
        monitor_state = st
    End Sub
    Public Shared Function get_load_state() As Integer
        Return (load_state)
    End Function
    Public Shared Function get_proc_state() As Integer
        Return (proc_state)
    End Function

    Public Shared Function get_unload_state() As Integer
        Return (unload_state)
    End Function

    Public Shared Function get_monitor_state() As Integer
        Return (monitor_state)
    End Function

    ''' <summary>
    ''' Puts every stage at -1 (SOPE_INACTIVE). No table row has state -1, so the scans accept
    ''' nothing until a stage is given an idle or step value.
    ''' </summary>
    Public Shared Sub init_WP_state()
        set_load_state(-1)
        set_proc_state(-1)
        set_unload_state(-1)
        set_monitor_state(-1)
    End Sub

    ''' <summary>
    ''' Ownership of the allocated block passes to the chosen worker's queue. The reader must free
    ''' it with FreeCoTaskMem, as wp_func.wait_msg does.
    ''' </summary>
    Public Shared Sub send_wp_msg(ByVal attr As Integer, ByVal code As Integer, _
                      ByVal end_status As Integer, ByVal para1 As Integer, _
                      ByVal para2 As IntPtr, ByVal para3 As IntPtr)

        Dim msg As DSH_WP_MSG
        Dim p As IntPtr
        Dim k As Integer

        msg = New DSH_WP_MSG
        msg.code = code
        msg.end_status = end_status
        msg.para1 = para1
        msg.para2 = para2
        msg.para3 = para3
        p = Runtime.InteropServices.Marshal.AllocCoTaskMem( _
                        Runtime.InteropServices.Marshal.SizeOf(msg))
        ' False because the block is freshly allocated and holds no earlier content to release.
        Runtime.InteropServices.Marshal.StructureToPtr(msg, p, False)
        ' The pointer is queued before the event is set, so a worker woken by the event already
        ' finds the message waiting.
        Select Case attr
            Case ATTR_LOAD
                wp_load.msg_queue.put(p)
                wp_load.trigEvent.Set()
                Exit Select
            Case ATTR_PROC
                wp_proc.msg_queue.put(p)
                wp_proc.trigEvent.Set()
                Exit Select
            Case ATTR_UNLOAD
                wp_unload.msg_queue.put(p)
                wp_unload.trigEvent.Set()
                Exit Select
            Case Else
                Exit Select

        End Select

    End Sub

    ''' <summary>
    ''' Asks the engine for the job list only until one call succeeds. Once job_count &gt; 0 the
    ''' flag stays 1 and later calls return the cached count. Example: a first call yielding 3 sets
    ''' the flag, and every later call returns 3 without asking again.
    ''' </summary>
    Public Shared Function setup_job_info() As Integer
        If job_setup_flag = 0 Then
            job_count = job_list.JOB_set_info_on_engine(1)
            ' On a count of 0 or less the flag stays 0, so the next call retries after the log
            ' line and message box.
            If job_count <= 0 Then
                formMain.fm.OutLog(" !! job_count = " + job_count.ToString)
                MessageBox.Show("  !! Host WP Simulation - ** No Job available **")
            Else
                job_setup_flag = 1
            End If

        End If
        Return (job_count)
    End Function
End Class
