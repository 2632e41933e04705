/*
 * Collects the numeric codes used when building and reading messages. These are a format code per
 * data item, index numbers for object types, control job attributes, carrier actions and carrier
 * attributes, and the same equipment state codes that sim_const defines.
 */
namespace PrinoRix
{
    //
    // item formats, object attributes and state constants
    //
    internal class user_def
    {
        /// <summary>
        /// Many items share one format code: VID, CEID, SVID, ECID, RPID, ALID, DATAID, DATALENGTH
        /// and LENGTH all use 44. Because each item has its own constant, one item's format can
        /// change without touching the others.
        /// </summary>
        public const int FMT_VID = 44;
        public const int FMT_CEID = 44;
        public const int FMT_SVID = 44;
        public const int FMT_ECID = 44;
        public const int FMT_RPID = 44;
        public const int FMT_ALID = 44;
        public const int FMT_ALCD = 8;
        public const int FMT_DATAID = 44;
        public const int FMT_PTN = 41;
        public const int FMT_TALED = 9;
        public const int FMT_DATALENGTH = 44;
        public const int FMT_LENGTH = 44;
        public const int FMT_LIMITID = 8;
        public const int FMT_PPID = 16;
        public const int FMT_PPBODY = 16;
        public const int FMT_TRID = 16;
        public const int FMT_SMPLN = 42;
        public const int FMT_CARID = 16;
        public const int FMT_PRJID = 16;
        public const int FMT_OBJID = 16;
        //
        // object type
        //
        public const int MAX_OBJ_TYPE = 16;
        /// <summary>
        /// These are object type indices 0 to 2, with MAX_OBJ_TYPE giving an upper bound of 16.
        /// </summary>
        public const int EN_ControlJob = 0;
        public const int EN_xxx1 = 1;
        public const int EN_xxx2 = 2;
        //
        // control job attribute
        //
        public const int MAX_CJ_ATTRID = 16;
        /// <summary>
        /// Control job attribute indices run from 0 to 11 under a bound of 16. EN_ObjID here and
        /// EN_ControlJob above are both 0, so the EN_ prefix alone does not show which list an
        /// index belongs to.
        /// </summary>
        public const int EN_ObjID = 0;
        public const int EN_CarrierInputSpec = 1;
        public const int EN_CurrentPRJob = 2;
        public const int EN_DataCollectionPlan = 3;
        public const int EN_MtrlOutByStatus = 4;
        public const int EN_MtrlOutSpec = 5;
        public const int EN_PauseSpec = 6;
        public const int EN_ProcessingCtrlSpec = 7;
        public const int EN_ProcessingOrderMgmt = 8;
        public const int EN_PRJobStatusList = 9;
        public const int EN_StartMethod = 10;
        public const int EN_State = 11;
        //
        // carrier action
        //
        public const int MAX_CA_ACTION = 16;
        /// <summary>
        /// Carrier action indices run from 0 to 11 under a bound of 16. The carrier attributes
        /// below share the CA_ prefix, and CA_Bind and CA_ObjId are both 0.
        /// </summary>
        public const int CA_Bind = 0;
        public const int CA_CancelBind = 1;
        public const int CA_CancelCarrier = 2;
        public const int CA_CancelCarrierAtPort = 3;
        public const int CA_CancelCarrierNotification = 4;
        public const int CA_CancelCarrierOut = 5;
        public const int CA_CarrierIn = 6;
        public const int CA_CarrierNotification = 7;
        public const int CA_CarrierOut = 8;
        public const int CA_CarrierReCreate = 9;
        public const int CA_CarrierRelease = 10;
        public const int CA_ProceedWithCarrier = 11;
        //
        // carrier attribute
        //
        public const int MAX_CA_ATTRID = 16;
        /// <summary>
        /// Carrier attribute indices run from 0 to 9 under a bound of 16.
        /// </summary>
        public const int CA_ObjId = 0;
        public const int CA_Capacity = 1;
        public const int CA_CarrierAccessingStatus = 2;
        public const int CA_CarrierIDStatus = 3;
        public const int CA_ContentMap = 4;
        public const int CA_LocationID = 5;
        public const int CA_SlotMap = 6;
        public const int CA_SlotMapStatus = 7;
        public const int CA_SubStrateCount = 8;
        public const int CA_Usage = 9;
        //
        // port transfer state
        //
        public const int ST_PortTrOutOfService = 0;
        /// <summary>
        /// Transfer states 0 to 3 describe the port's load readiness and are held separately from
        /// association.
        /// </summary>
        public const int ST_PortTrTransferBlocked = 1;
        public const int ST_PortTrReadyToLoad = 2;
        public const int ST_PortTrReadyToUnload = 3;
        /// <summary>
        /// The association flag reuses 0 and 1, so it needs its own variable next to the transfer
        /// state.
        /// </summary>
        public const int ST_PortNotAssociated = 0;
        public const int ST_PortAssociated = 1;
        //
        // carrier state
        //
        public const int ST_CarIdNotRead = 0;
        /// <summary>
        /// Carrier ID status counts from 0 to 4, with 4 marking NotExist.
        /// </summary>
        public const int ST_CarIdWaitingForHost = 1;
        public const int ST_CarIdVerificationOK = 2;
        public const int ST_CarIdVerificationFail = 3;
        public const int ST_CarIdNotExist = 4;
        /// <summary>
        /// Accessing status and slot map status each start again at 0, and each ends with 4 as its
        /// NotExist value.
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
        /// Location IDs take the form L, port number, then 1 for undocked or 2 for docked; for
        /// example, port 3 undocked is L31.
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
        /// The substrate location, processing, occupancy, type, usage and ID confirmation groups
        /// each count from 0 and overlap in value.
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
        /// Control job states range from Queued at 0 to Completed at 5.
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
        /// Process job states range from Pooled at 0 to Aborting at 9.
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
    }
}
