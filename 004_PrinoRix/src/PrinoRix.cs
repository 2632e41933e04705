/*
 * Holds the shared constants, the Win32 imports and a table-driven state machine that moves the
 * load, process and unload phases forward as collection-event IDs (CEIDs) arrive. wm_msg numbers
 * custom window messages from 3000 to 3032, which is above WM_USER (0x0400) and so clear of system
 * messages. WinAPI wraps the user32 and kernel32 calls for sending messages, mutexes, events and
 * memory copy. WP_MSG owns three static 64-row transition tables. The setup_* methods must fill
 * them before the scan_ce_for_* methods are useful. Each scan matches a CEID against the current
 * phase state held by DshWpInfo and writes the next state back there.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;


namespace PrinoRix
{
    //
    // embed wm name to int
    //
    public class wm_msg
    {
        //
        // formMain.cs uses
        //
        public const Int32 WM_pass_info = 3000;
        public const Int32 WM_log = 3001;
        public const Int32 WM_trace_log = 3002;
        public const Int32 WM_hsms_state = 3003;
        public const Int32 WM_comm_state = 3004;
        public const Int32 WM_s6f11_count = 3005;
        public const Int32 WM_bump_ceid_index = 3006;
        public const Int32 WM_s5f1_count = 3007;
        public const Int32 WM_bump_alid_index = 3008;
        public const Int32 WM_btn = 3009;
        public const Int32 WM_load_state = 3010;
        public const Int32 WM_proc_state = 3011;
        public const Int32 WM_unload_state = 3012;
        public const Int32 WM_wp_end = 3013;
        //
        // user defined wm_ member
        //
        public const Int32 WM_load_lamp = 3020;
        public const Int32 WM_proc_lamp = 3021;
        public const Int32 WM_unload_lamp = 3022;
        /// <summary>
        /// From WM_init on, the numbering restarts at 3000, so these values collide with the group
        /// above: WM_init and WM_pass_info are both 3000, and WM_btnLoad and WM_load_lamp are both
        /// 3020. The number alone cannot tell such messages apart.
        /// </summary>
        public const Int32 WM_init = 3000;
        public const Int32 WM_dir = 3001;
        public const Int32 WM_proc_info = 3002;
        public const Int32 WM_state = 3003;
        public const Int32 WM_wp_count = 3004;
        public const Int32 WM_lamp_set = 3005;
        public const Int32 WM_cycle_time = 3006;
        public const Int32 WM_carid = 3007;
        public const Int32 WM_rcpid = 3008;
        public const Int32 WM_prjid = 3009;
        public const Int32 WM_cjid = 3010;
        public const Int32 WM_usage = 3011;
        public const Int32 WM_location = 3012;
        public const Int32 WM_control = 3013;
        public const Int32 WM_access = 3014;
        public const Int32 WM_term_msg = 3015;
        public const Int32 WM_alarm = 3016;
        public const Int32 WM_refresh = 3018;
        public const Int32 WM_dgv_tab = 3019;
        public const Int32 WM_btnLoad = 3020;
        public const Int32 WM_btnLoadEnd = 3021;
        public const Int32 WM_btnVerifyId = 3022;
        public const Int32 WM_btnOpenFoup = 3023;
        public const Int32 WM_btnSlotMap = 3024;
        public const Int32 WM_btnProcStart = 3025;
        public const Int32 WM_btnProcEnd = 3026;
        public const Int32 WM_btnCloseFoup = 3027;
        public const Int32 WM_btnUnload = 3028;
        public const Int32 WM_btnResetAll = 3029;
        public const Int32 WM_txtPt = 3030;
        public const Int32 WM_txtDock = 3031;
        public const Int32 WM_txtWork = 3032;
    }

    //
    //   sendmessage, createmutex, etc.
    //
    public class WinAPI
    {
        /// <summary>
        /// The four overloads bind the same user32 export so that wParam and lParam can each be
        /// passed as a plain int or as an IntPtr without casting. SendMessage returns only after
        /// the target window has handled the message, and a call from the window's own thread runs
        /// the handler inline.
        /// </summary>
        [DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wp, int lp);
        [DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, int lp);
        [DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wp, IntPtr lp);
        [DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, IntPtr lp);
        //
        [DllImport("kernel32.dll")]
        public static extern IntPtr CreateMutex(IntPtr attr, Boolean own, Byte[] name);
        /// <summary>
        /// The string overload lets the marshaller convert a .NET name, while the byte-array
        /// overload above takes a name the caller has already encoded. If a mutex of that name
        /// already exists, either overload returns a handle to it and ignores own.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern IntPtr CreateMutex(IntPtr attr, Boolean own, string name);
        /// <summary>
        /// evt_name is a raw pointer, so IntPtr.Zero creates an unnamed event. With man_reset true,
        /// the event stays signalled until ResetEvent is called.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern IntPtr CreateEvent(int security, Boolean man_reset, Boolean init_state, IntPtr evt_name);
        [DllImport("kernel32.dll")]
        public static extern Boolean SetEvent(IntPtr hevent);
        [DllImport("kernel32.dll")]
        public static extern Boolean ResetEvent(IntPtr hevent);
        /// <summary>
        /// t is a timeout in milliseconds, and 0xFFFFFFFF waits forever. The result is 0 when the
        /// object is signalled, 0x80 for an abandoned mutex, 0x102 on timeout and 0xFFFFFFFF on
        /// failure.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern uint WaitForSingleObject(IntPtr h, uint t);
        /// <summary>
        /// Only the thread that owns the mutex can release it, once for each successful wait or for
        /// the initial ownership.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern void ReleaseMutex(IntPtr h);
        [DllImport("kernel32.dll")]
        public static extern Boolean CloseHandle(IntPtr h);
        [DllImport("kernel32.dll")]
        public static extern Int32 GetLastError();
        //
        [DllImport("Kernel32.Dll", EntryPoint = "RtlMoveMemory")]			// Memory Copy			
        public static extern void CopyMemory(
                                        IntPtr outDest, IntPtr inSrc, UInt32 inNumOfBytes);
    }

    //
    //    this class is for CE-WP transition
    //
    public class WP_MSG
    {       //
            // wp-kind
            //
        public const Int32 XLOAD = 1;
        public const Int32 XPROC = 2;
        public const Int32 XUNLOAD = 3;
        //
        //
        // ce-state transition table
        //
        public struct TCE_WP_TAB
        {
            /// <summary>
            /// Each row reads like this: when event ceid arrives while the phase is in state, the
            /// phase moves to next_state. A next_state of -1 accepts the event without moving, and
            /// a ceid of 0 ends a table.
            /// </summary>
            public UInt32 ceid;
            public Int32 state;
            public Int32 sub_state;
            public Int32 next_state;
        }
        //
        public static TCE_WP_TAB[] load_ce_wp_tab = new TCE_WP_TAB[64];
        /// <summary>
        /// The three tables hold 64 zeroed rows until the setup methods run. Before that, every
        /// scan hits the terminator at index 0 and returns 0. Once filled, the load table uses 12
        /// rows, the proc table 8 and the unload table 4, each count including the terminator.
        /// </summary>
        public static TCE_WP_TAB[] proc_ce_wp_tab = new TCE_WP_TAB[64];
        public static TCE_WP_TAB[] unload_ce_wp_tab = new TCE_WP_TAB[64];
        //
        //
        // scan CEID for load,proc,unload
        //
        public static int scan_ce_for_load(UInt32 ceid)
        {
            // While the load phase is inactive, every event is ignored: the scan returns 0 without
            // reading the state or the table.
            if (WpLoad.active_flag == 0) return 0;
            //
            int state = DshWpInfo.get_load_state();
            // Rows are checked in order up to the ceid 0 terminator, and the first row whose ceid
            // and state both match wins. When one CEID appears in several rows, as 15794 does four
            // times in the load table, the current state picks the row.
            for (int i = 0; load_ce_wp_tab[i].ceid != 0; i++)
            {
                if (load_ce_wp_tab[i].ceid == ceid && state == load_ce_wp_tab[i].state)
                {
                    // A row with next_state -1 leaves the state untouched, but the event still
                    // counts as handled.
                    if (load_ce_wp_tab[i].next_state != -1)
                    {
                        DshWpInfo.set_load_state(load_ce_wp_tab[i].next_state);
                    }
                    // The scan returns 1 on a match and 0 when no row fits. For example, in
                    // SOPE_LOAD_START, CEID 15793 sets SOPE_LOAD_END and returns 1. The same CEID
                    // in SOPE_LOAD_IDLE returns 0 and changes nothing.
                    return 1;
                }
            }
            //
            return 0;
        }
        //
        public static int scan_ce_for_proc(UInt32 ceid)
        {
            // This is the same scan as the load version, but it uses proc_ce_wp_tab, the
            // WpProc.active_flag gate, and the proc state in DshWpInfo.
            if (WpProc.active_flag == 0) return 0;
            //
            int state = DshWpInfo.get_proc_state();
            for (int i = 0; proc_ce_wp_tab[i].ceid != 0; i++)
            {
                if (proc_ce_wp_tab[i].ceid == ceid && state == proc_ce_wp_tab[i].state)
                {
                    if (proc_ce_wp_tab[i].next_state != -1)
                    {
                        DshWpInfo.set_proc_state(proc_ce_wp_tab[i].next_state);
                    }
                    return 1;
                }
            }
            //
            return 0;
        }
        //
        public static int scan_ce_for_unload(UInt32 ceid)
        {
            // This is the same scan again for the unload phase. CEID 15792 appears in both the
            // load and unload tables. Each scan reads only its own table, flag and state, so one
            // event can move both phases if both scans are called and both states match.
            if (WpUnload.active_flag == 0) return 0;
            //
            int state = DshWpInfo.get_unload_state();
            for (int i = 0; unload_ce_wp_tab[i].ceid != 0; i++)
            {
                if (unload_ce_wp_tab[i].ceid == ceid && state == unload_ce_wp_tab[i].state)
                {
                    if (unload_ce_wp_tab[i].next_state != -1)
                    {
                        DshWpInfo.set_unload_state(unload_ce_wp_tab[i].next_state);
                    }
                    return 1;
                }
            }
            //
            return 0;
        }
        //
        //  initialize ce-wp transition table
        //
        public static void setup_load_ce_wp_tab()
        {
            // sp is the next free row. Each block fills one row and advances sp, and the row after
            // the last block gets ceid 0 as the terminator. New rows therefore go before that
            // line, and at most 63 rows plus the terminator fit in the 64-row array.
            Int32 sp;
            //
            sp = 0;
            //
            load_ce_wp_tab[sp].ceid = 15792;        // ToAccessing?R-15 [ * ]
            // The normal load path runs as follows. 15792 in LOAD_IDLE moves to LOAD_START, 15793
            // moves to LOAD_END, and 15794 moves to READ_CARID. No row here leaves
            // SOPE_READ_CARID. From PORT_ASSOCIATED, 15795 or 15800 moves to ID_VERIFY_END, 15797
            // moves to OPEN_FOUP, 15794 moves to READ_SLOTMAP, and 15798 moves to
            // SLOTMAP_VERIFY_END.
            load_ce_wp_tab[sp].state = DshWpInfo.SOPE_LOAD_IDLE;         // L-100
            load_ce_wp_tab[sp].sub_state = -1;
            load_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_LOAD_START;      // L-1
            sp += 1;
            //
            load_ce_wp_tab[sp].ceid = 15793;        // ToAccessing->InAccess.R-25 [1:L-1/3:L-3->L-2]
            load_ce_wp_tab[sp].state = DshWpInfo.SOPE_LOAD_START;           // L-1 state
            load_ce_wp_tab[sp].sub_state = -1;
            load_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_LOAD_END;      // L-2
            sp += 1;
            //
            load_ce_wp_tab[sp].ceid = 15794;        // InAccess (CADATA)->Complete.R-26
            load_ce_wp_tab[sp].state = DshWpInfo.SOPE_READ_CARID;           // L-3 state for default
            load_ce_wp_tab[sp].sub_state = -1;
            load_ce_wp_tab[sp].next_state = -1;     // L-3
            sp += 1;
            //
            load_ce_wp_tab[sp].ceid = 15794;        // for Bypass
            // Four rows share CEID 15794, and only their state column differs. In READ_CARID and
            // READ_SLOTMAP the event is accepted without moving, LOAD_END moves to READ_CARID, and
            // OPEN_FOUP moves to READ_SLOTMAP.
            load_ce_wp_tab[sp].state = DshWpInfo.SOPE_LOAD_END;           // L-2 state
            load_ce_wp_tab[sp].sub_state = -1;
            load_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_READ_CARID;      // L-3
            sp += 1;
            //
            load_ce_wp_tab[sp].ceid = 15794;        // for Bypass
            load_ce_wp_tab[sp].state = DshWpInfo.SOPE_READ_SLOTMAP;           // L-7 state
            load_ce_wp_tab[sp].sub_state = -1;
            load_ce_wp_tab[sp].next_state = -1;     // no change
            sp += 1;
            //
            load_ce_wp_tab[sp].ceid = 15795;        // NeedsProcessiong->InProcess.R-27 [1:L-4->L-5]
            load_ce_wp_tab[sp].state = DshWpInfo.SOPE_PORT_ASSOCIATED;           // L-4 state
            load_ce_wp_tab[sp].sub_state = -1;
            load_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_ID_VERIFY_END;      // L-5
            sp += 1;
            //
            load_ce_wp_tab[sp].ceid = 15796;        // NeedsProcessiong->Processded.R-28
            // From PORT_ASSOCIATED, 15796 is acknowledged without moving, whereas 15795 and 15800
            // both lead to SOPE_ID_VERIFY_END.
            load_ce_wp_tab[sp].state = DshWpInfo.SOPE_PORT_ASSOCIATED;           // L-4 state
            load_ce_wp_tab[sp].sub_state = -1;
            load_ce_wp_tab[sp].next_state = -1;     // no change
            sp += 1;
            //
            load_ce_wp_tab[sp].ceid = 15800;        // Rejectted->Processded.R-29
            load_ce_wp_tab[sp].state = DshWpInfo.SOPE_PORT_ASSOCIATED;           // L-4 state
            load_ce_wp_tab[sp].sub_state = -1;
            load_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_ID_VERIFY_END;      // L-5
            sp += 1;
            //
            load_ce_wp_tab[sp].ceid = 15797;        // InProcess->Processded.R-30
            load_ce_wp_tab[sp].state = DshWpInfo.SOPE_ID_VERIFY_END;           // L-5 state
            load_ce_wp_tab[sp].sub_state = -1;
            load_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_OPEN_FOUP;      // L-6
            sp += 1;
            //
            load_ce_wp_tab[sp].ceid = 15794;        // Processded (CADATA)->Completed.R-31
            load_ce_wp_tab[sp].state = DshWpInfo.SOPE_OPEN_FOUP;           // L-6 state
            load_ce_wp_tab[sp].sub_state = -1;
            load_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_READ_SLOTMAP;      // L-7
            sp += 1;
            //
            load_ce_wp_tab[sp].ceid = 15798;        // Processed->Rejected.R-32
            load_ce_wp_tab[sp].state = DshWpInfo.SOPE_READ_SLOTMAP;           // L-7 state
            load_ce_wp_tab[sp].sub_state = -1;
            load_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_SLOTMAP_VERIFY_END;      // L-8
            sp += 1;
            //
            load_ce_wp_tab[sp].ceid = 0;            // end of table
        }
        //
        public static void setup_proc_ce_wp_tab()
        {
            int sp;
            //
            sp = 0;
            //
            proc_ce_wp_tab[sp].ceid = 15801;        // Pooled->Setting R-8
            // Only three proc rows change the state. 15810 in CJ_READY moves to
            // WAIT_FOR_PROC_START, 15826 in PRJ_COMPLETE moves to CJ_COMPLETE, and 15827 in
            // CJ_COMPLETE moves to WAIT_FOR_CJ_DELETE. 15801, 15809 and 15817 are accepted in
            // their states without moving.
            proc_ce_wp_tab[sp].state = DshWpInfo.SOPE_PRJ_READY;          // P-10 state
            proc_ce_wp_tab[sp].sub_state = -1;
            proc_ce_wp_tab[sp].next_state = -1;     // no change
            sp += 1;
            //
            proc_ce_wp_tab[sp].ceid = 15809;        // Setup->WatingForHost R-10
            proc_ce_wp_tab[sp].state = DshWpInfo.SOPE_CJ_READY;          // P-11 
            proc_ce_wp_tab[sp].sub_state = -1;
            proc_ce_wp_tab[sp].next_state = -1;     // no change
            sp += 1;
            //
            proc_ce_wp_tab[sp].ceid = 15810;        // Setup->Processing WHEN AUTO-START R-11
            proc_ce_wp_tab[sp].state = DshWpInfo.SOPE_CJ_READY;          // P-11 
            proc_ce_wp_tab[sp].sub_state = -1;
            proc_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_WAIT_FOR_PROC_START;     // P-12
            sp += 1;
            //
            proc_ce_wp_tab[sp].ceid = 15817;        // WatingForHost->Processing R-12
            proc_ce_wp_tab[sp].state = DshWpInfo.SOPE_WAIT_FOR_PROC_END;          // P-13 
            proc_ce_wp_tab[sp].sub_state = -1;
            proc_ce_wp_tab[sp].next_state = -1;     // P-13
            sp += 1;
            //
            proc_ce_wp_tab[sp].ceid = 15825;        // Processing->ProcessingCompleted
            // This row writes SOPE_PRJ_COMPLETE back over itself, so 15825 leaves the state
            // unchanged. Unlike a -1 row, it still calls set_proc_state.
            proc_ce_wp_tab[sp].state = DshWpInfo.SOPE_PRJ_COMPLETE;          // P-14
            proc_ce_wp_tab[sp].sub_state = -1;
            proc_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_PRJ_COMPLETE;     // P-14
            sp += 1;
            //
            proc_ce_wp_tab[sp].ceid = 15826;        // ProcessingCompleted->Reserved
            proc_ce_wp_tab[sp].state = DshWpInfo.SOPE_PRJ_COMPLETE;          // P-14
            proc_ce_wp_tab[sp].sub_state = -1;
            proc_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_CJ_COMPLETE;     // P-15
            sp += 1;
            //
            proc_ce_wp_tab[sp].ceid = 15827;        // Reserved->ProcessingComplete R-17
            proc_ce_wp_tab[sp].state = DshWpInfo.SOPE_CJ_COMPLETE;          // P-15
            proc_ce_wp_tab[sp].sub_state = -1;
            proc_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_WAIT_FOR_CJ_DELETE;     // P-16
            sp += 1;
            //
            proc_ce_wp_tab[sp].ceid = 0;            // end of table
        }
        //
        public static void setup_unload_ce_wp_tab()
        {
            int sp;
            //
            sp = 0;
            //
            unload_ce_wp_tab[sp].ceid = 15828;        // ToNotAccess->InWaitingForHost R-18 [ * ] 
            // The unload path runs UNLOAD_IDLE to CLOSE_FOUP on 15828, CLOSE_FOUP to UNLOAD_START
            // on 15792, and UNLOAD_START to UNLOAD_END on 15861.
            unload_ce_wp_tab[sp].state = DshWpInfo.SOPE_UNLOAD_IDLE;         // U-102 state
            unload_ce_wp_tab[sp].sub_state = -1;
            unload_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_CLOSE_FOUP;     // U-17
            sp += 1;
            //
            unload_ce_wp_tab[sp].ceid = 15792;        // ToWaitingForHost->InAccess.R-25 [1:U-17/3:U-18->U-19]
            unload_ce_wp_tab[sp].state = DshWpInfo.SOPE_CLOSE_FOUP;          // U-17 state
            unload_ce_wp_tab[sp].sub_state = -1;
            unload_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_UNLOAD_START;     // U-18
            sp += 1;
            //
            unload_ce_wp_tab[sp].ceid = 15861;        // S6F11:CEID=15861
            unload_ce_wp_tab[sp].state = DshWpInfo.SOPE_UNLOAD_START;          // S-18 state 
            unload_ce_wp_tab[sp].sub_state = -1;
            unload_ce_wp_tab[sp].next_state = DshWpInfo.SOPE_UNLOAD_END;     // unload S-19
            sp += 1;
            //
            unload_ce_wp_tab[sp].ceid = 0;            // end of table
        }
    }
}
