/*
 * Defines the simulator's operation-step numbers and the codes for communication, port, carrier,
 * substrate, control job and process job states. It also maps a step number back to its name for
 * display. Each group counts from 0, so a bare integer has meaning only within its own group. The
 * state groups carry the same names and values as user_def.
 */
namespace PrinoRix
{
    //
    // simulator operation states and equipment state constants
    //
    internal class sim_const
    {
        /// <summary>
        /// The SOPE_ steps run from 0 to 19 in the order of one carrier cycle: load, ID read, slot
        /// map, job setup, processing, job completion, then close and unload. get_sim_state_name
        /// relies on this list.
        /// </summary>
        public const int SOPE_IDLE = 0;
        public const int SOPE_LOAD_START = 1;
        public const int SOPE_LOAD_END = 2;
        public const int SOPE_READ_CARID = 3;
        public const int SOPE_PORT_ASSOCIATED = 4;
        public const int SOPE_ID_VERIFY_END = 5;
        public const int SOPE_OPEN_FOUP = 6;
        public const int SOPE_READ_SLOTMAP = 7;
        public const int SOPE_SLOTMAP_VERIFY_END = 8;
        public const int SOPE_PPID_READY = 9;
        public const int SOPE_PRJ_READY = 10;
        public const int SOPE_CJ_READY = 11;
        public const int SOPE_PROC_START = 12;
        public const int SOPE_PROC_END = 13;
        public const int SOPE_PRJ_COMPLETE = 14;
        public const int SOPE_CJ_COMPLETE = 15;
        public const int SOPE_CJ_DELETE = 16;
        public const int SOPE_CLOSE_FOUP = 17;
        public const int SOPE_UNLOAD_START = 18;
        public const int SOPE_UNLOAD_END = 19;
        //
        // communication state
        //
        public const int ST_COMM_DISABLED = 0;
        /// <summary>
        /// A single numbering from 0 to 5 covers both the enabled/disabled switch and the steps
        /// toward communicating, so one int holds the whole communication state.
        /// </summary>
        public const int ST_COMM_ENABLED = 1;
        public const int ST_NOT_COMMUNICATING = 2;
        public const int ST_WAIT_CRA = 3;
        public const int ST_WAIT_DELAY = 4;
        public const int ST_COMMUNICATING = 5;
        //
        // port transfer state
        //
        public const int ST_PortTrOutOfService = 0;
        /// <summary>
        /// Port transfer states run from 0 to 3 and are independent of the association flag below.
        /// </summary>
        public const int ST_PortTrTransferBlocked = 1;
        public const int ST_PortTrReadyToLoad = 2;
        public const int ST_PortTrReadyToUnload = 3;
        /// <summary>
        /// The association state reuses 0 and 1 and is kept apart from the transfer state.
        /// </summary>
        public const int ST_PortNotAssociated = 0;
        public const int ST_PortAssociated = 1;
        //
        // carrier state
        //
        public const int ST_CarIdNotRead = 0;
        public const int ST_CarIdWaitingForHost = 1;
        public const int ST_CarIdVerificationOK = 2;
        public const int ST_CarIdVerificationFail = 3;
        public const int ST_CarIdNotExist = 4;
        /// <summary>
        /// The accessing status, and below it the slot map status, count from 0 again. In all three
        /// carrier groups, 4 is the NotExist value.
        /// </summary>
        public const int ST_CarProcNotAccess = 0;
        public const int ST_CarProcInAccess = 1;
        public const int ST_CarProcComplete = 2;
        public const int ST_CarProcStopped = 3;
        public const int ST_CarProcNotExist = 4;
        public const int ST_SlotMapNotRead = 0;
        public const int ST_SlotMapWaitingForHost = 1;
        public const int ST_SlotMapVerificationOK = 2;
        public const int ST_SlotMapVerificationFail = 3;
        public const int ST_SlotNotExist = 4;
        /// <summary>
        /// Usage and location are strings, not codes. A location ID is L, then the port number,
        /// then 1 for undocked or 2 for docked, so port 2 docked is L22.
        /// </summary>
        public const string USAGE_Product = "PRODUCT";
        public const string USAGE_NPW = "NPW";
        public const string LOC_PT1_UNDOCK = "L11";
        public const string LOC_PT1_DOCK = "L12";
        public const string LOC_PT2_UNDOCK = "L21";
        public const string LOC_PT2_DOCK = "L22";
        public const string LOC_PT3_UNDOCK = "L31";
        public const string LOC_PT3_DOCK = "L32";
        //
        // substrate state
        //
        public const int ST_AtSource = 0;
        /// <summary>
        /// The six substrate groups each restart at 0: location 0–2, processing 0–6, occupancy 0–1,
        /// type 0–3, usage 0–2 and ID confirmation 0–3. Only the group known from context gives a
        /// value its meaning.
        /// </summary>
        public const int ST_AtWork = 1;
        public const int ST_AtDestinatin = 2;
        public const int ST_SUBST_NeedsProcessing = 0;
        public const int ST_SUBST_InProcess = 1;
        public const int ST_SUBST_Processed = 2;
        public const int ST_SUBST_Aborted = 3;
        public const int ST_SUBST_Stopped = 4;
        public const int ST_SUBST_Rejected = 5;
        public const int ST_SUBST_Lost = 6;
        public const int ST_SUBST_Unoccupied = 0;
        public const int ST_SUBST_Occupied = 1;
        public const int SUBST_TYPE_Wafer = 0;
        public const int SUBST_TYPE_FlatPanel = 1;
        public const int SUBST_TYPE_CD = 2;
        public const int SUBST_TYPE_Mask = 3;
        public const int SUBST_USAGE_Product = 0;
        public const int SUBST_USAGE_Test = 1;
        public const int SUBST_USAGE_Filler = 2;
        public const int ST_SUBST_NotConfirmed = 0;
        public const int ST_SUBST_WaitingForHost = 1;
        public const int ST_SUBST_Confirmed = 2;
        public const int ST_SUBST_ConfirmationFailed = 3;
        //
        // control job state
        //
        public const int ST_CJ_Queued = 0;
        /// <summary>
        /// Control job states run from 0 to 5, and Completed is the highest.
        /// </summary>
        public const int ST_CJ_Selected = 1;
        public const int ST_CJ_WaitingForHost = 2;
        public const int ST_CJ_Executing = 3;
        public const int ST_CJ_Paused = 4;
        public const int ST_CJ_Completed = 5;
        //
        // process job state
        //
        public const int ST_PRJ_Pooled = 0;
        /// <summary>
        /// Process job states run from 0 to 9. The pause, stop and abort values (6–9) come after
        /// Reserved.
        /// </summary>
        public const int ST_PRJ_Settingup = 1;
        public const int ST_PRJ_WaitingForHost = 2;
        public const int ST_PRJ_Processing = 3;
        public const int ST_PRJ_ProcessComplete = 4;
        public const int ST_PRJ_Reserved = 5;
        public const int ST_PRJ_Pausing = 6;
        public const int ST_PRJ_Paused = 7;
        public const int ST_PRJ_Stopping = 8;
        public const int ST_PRJ_Aborting = 9;
        //
        // simulator state name
        //
        public static string get_sim_state_name(int st)
        {
            // Compares st with each step in turn and returns the constant's own name. Any value
            // outside 0 to 19 gives the SOPE_?????????? placeholder. For example, 7 returns
            // SOPE_READ_SLOTMAP, while 20 or -1 return the placeholder.
            if (st == SOPE_IDLE) return "SOPE_IDLE";
            else if (st == SOPE_LOAD_START) return "SOPE_LOAD_START";
            else if (st == SOPE_LOAD_END) return "SOPE_LOAD_END";
            else if (st == SOPE_READ_CARID) return "SOPE_READ_CARID";
            else if (st == SOPE_PORT_ASSOCIATED) return "SOPE_PORT_ASSOCIATED";
            else if (st == SOPE_ID_VERIFY_END) return "SOPE_ID_VERIFY_END";
            else if (st == SOPE_OPEN_FOUP) return "SOPE_OPEN_FOUP";
            else if (st == SOPE_READ_SLOTMAP) return "SOPE_READ_SLOTMAP";
            else if (st == SOPE_SLOTMAP_VERIFY_END) return "SOPE_SLOTMAP_VERIFY_END";
            else if (st == SOPE_PPID_READY) return "SOPE_PPID_READY";
            else if (st == SOPE_PRJ_READY) return "SOPE_PRJ_READY";
            else if (st == SOPE_CJ_READY) return "SOPE_CJ_READY";
            else if (st == SOPE_PROC_START) return "SOPE_PROC_START";
            else if (st == SOPE_PROC_END) return "SOPE_PROC_END";
            else if (st == SOPE_PRJ_COMPLETE) return "SOPE_PRJ_COMPLETE";
            else if (st == SOPE_CJ_COMPLETE) return "SOPE_CJ_COMPLETE";
            else if (st == SOPE_CJ_DELETE) return "SOPE_CJ_DELETE";
            else if (st == SOPE_CLOSE_FOUP) return "SOPE_CLOSE_FOUP";
            else if (st == SOPE_UNLOAD_START) return "SOPE_UNLOAD_START";
            else if (st == SOPE_UNLOAD_END) return "SOPE_UNLOAD_END";
            else return "SOPE_??????????";
        }
    }
}
