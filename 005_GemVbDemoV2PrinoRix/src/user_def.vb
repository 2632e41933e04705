' Groups the numeric and string codes for the carrier, port, substrate, control-job and
' process-job models, along with format codes for data items. Nothing here runs; the class only
' holds constants, and as a Friend class it is visible only inside its own assembly.
imports ObdeLia.define

Friend Class user_def


    ''' <summary>
    ''' Only the numeric value reaches the code that uses these, so names sharing a value, such as
    ''' FMT_VID and FMT_CEID at 44, give the same format.
    ''' </summary>
    Public Const FMT_VID = 44
    Public Const FMT_CEID = 44
    Public Const FMT_SVID = 44
    Public Const FMT_ECID = 44
    Public Const FMT_RPID = 44
    Public Const FMT_ALID = 44
    Public Const FMT_ALCD = 8
    Public Const FMT_DATAID = 44
    Public Const FMT_PTN = 41
    Public Const FMT_TALED = 9
    Public Const FMT_DATALENGTH = 44
    Public Const FMT_LENGTH = 44
    Public Const FMT_LIMITID = 8
    Public Const FMT_PPID = 16
    Public Const FMT_PPBODY = 16
    Public Const FMT_TRID = 16
    Public Const FMT_SMPLN = 42
    Public Const FMT_CARID = 16
    Public Const FMT_PRJID = 16
    Public Const FMT_OBJID = 16


    Public Const MAX_OBJ_TYPE = 16

    Public Const EN_ControlJob = 0
    Public Const EN_xxx1 = 1
    Public Const EN_xxx2 = 2

    ''' <summary>
    ''' ControlJob attribute indices run from 0 to 11, below MAX_CJ_ATTRID.
    ''' </summary>
    Public Const MAX_CJ_ATTRID = 16
    'ControlJob class
    Public Const EN_ObjID = 0
    Public Const EN_CarrierInputSpec = 1
    Public Const EN_CurrentPRJob = 2
    Public Const EN_DataCollectionPlan = 3
    Public Const EN_MtrlOutByStatus = 4
    Public Const EN_MtrlOutSpec = 5
    Public Const EN_PauseSpec = 6
    Public Const EN_ProcessingCtrlSpec = 7
    Public Const EN_ProcessingOrderMgmt = 8
    Public Const EN_PRJobStatusList = 9
    Public Const EN_StartMethod = 10
    Public Const EN_State = 11

    ''' <summary>
    ''' The CA_ prefix names both the carrier actions (0-11) and the carrier attribute indices below
    ''' (0-9), so CA_Bind and CA_ObjId are both 0. The meaning depends on which list a value is used
    ''' with.
    ''' </summary>
    Public Const MAX_CA_ACTION = 16

    Public Const CA_Bind = 0
    Public Const CA_CancelBind = 1
    Public Const CA_CancelCarrier = 2
    Public Const CA_CancelCarrierAtPort = 3
    Public Const CA_CancelCarrierNotification = 4
    Public Const CA_CancelCarrierOut = 5
    Public Const CA_CarrierIn = 6
    Public Const CA_CarrierNotification = 7
    Public Const CA_CarrierOut = 8
    Public Const CA_CarrierReCreate = 9
    Public Const CA_CarrierRelease = 10
    Public Const CA_ProceedWithCarrier = 11

    Public Const MAX_CA_ATTRID = 16

    '  Carrier Object
    Public Const CA_ObjId = 0
    Public Const CA_Capacity = 1
    Public Const CA_CarrierAccessingStatus = 2
    Public Const CA_CarrierIDStatus = 3
    Public Const CA_ContentMap = 4
    Public Const CA_LocationID = 5
    Public Const CA_SlotMap = 6
    Public Const CA_SlotMapStatus = 7
    Public Const CA_SubStrateCount = 8
    Public Const CA_Usage = 9

    ''' <summary>
    ''' Port transfer, association, carrier ID, carrier accessing and slot map states follow. Each
    ''' group counts from 0 on its own, so values repeat across groups, and several groups end with
    ''' a NotExist value of 4.
    ''' </summary>
    Public Const ST_PortTrOutOfService = 0
    Public Const ST_PortTrTransferBlocked = 1
    Public Const ST_PortTrReadyToLoad = 2
    Public Const ST_PortTrReadyToUnload = 3

    Public Const ST_PortNotAssociated = 0
    Public Const ST_PortAssociated = 1

    Public Const ST_CarIdNotRead = 0
    Public Const ST_CarIdWaitingForHost = 1
    Public Const ST_CarIdVerificationOK = 2
    Public Const ST_CarIdVerificationFail = 3
    Public Const ST_CarIdNotExist = 4

    Public Const ST_CarProcNotAccess = 0
    Public Const ST_CarProcInAccess = 1
    Public Const ST_CarProcComplete = 2
    Public Const ST_CarProcStopped = 3
    Public Const ST_CarProcNotExist = 4


    Public Const ST_SlotMapNotRead = 0
    Public Const ST_SlotMapWaitingForHost = 1
    Public Const ST_SlotMapVerificationOK = 2
    Public Const ST_SlotMapVerificationFail = 3
    Public Const ST_SlotNotExist = 4

    Public Const USAGE_Product = "PRODUCT"
    Public Const USAGE_NPW = "NPW"

    ''' <summary>
    ''' A location ID is L, then the port digit, then 1 for undocked or 2 for docked; for example,
    ''' port 2 docked is L22.
    ''' </summary>
    Public Const LOC_PT1_UNDOCK = "L11"
    Public Const LOC_PT1_DOCK = "L12"
    Public Const LOC_PT2_UNDOCK = "L21"
    Public Const LOC_PT2_DOCK = "L22"
    Public Const LOC_PT3_UNDOCK = "L31"
    Public Const LOC_PT3_DOCK = "L32"

    Public Const ST_AtSource = 0
    Public Const ST_AtWork = 1
    Public Const ST_AtDestinatin = 2

    Public Const ST_SUBST_NeedsProcessing = 0
    Public Const ST_SUBST_InProcess = 1
    Public Const ST_SUBST_Processed = 2
    Public Const ST_SUBST_Aborted = 3
    Public Const ST_SUBST_Stopped = 4
    Public Const ST_SUBST_Rejected = 5
    Public Const ST_SUBST_Lost = 6

    ''' <summary>
    ''' Slot occupancy, substrate type, substrate usage and ID-confirmation values follow, each
    ''' group again restarting at 0.
    ''' </summary>
    Public Const ST_SUBST_Unoccupied = 0
    Public Const ST_SUBST_Occupied = 1

    Public Const SUBST_TYPE_Wafer = 0
    Public Const SUBST_TYPE_FlatPanel = 1
    Public Const SUBST_TYPE_CD = 2
    Public Const SUBST_TYPE_Mask = 3

    Public Const SUBST_USAGE_Product = 0
    Public Const SUBST_USAGE_Test = 1
    Public Const SUBST_USAGE_Filler = 2

    Public Const ST_SUBST_NotConfirmed = 0
    Public Const ST_SUBST_WaitingForHost = 1
    Public Const ST_SUBST_Confirmed = 2
    Public Const ST_SUBST_ConfirmationFailed = 3

    ''' <summary>
    ''' Control job states run from 0 to 5, and the process job states that follow run from 0 to 9.
    ''' </summary>
    Public Const ST_CJ_Queued = 0
    Public Const ST_CJ_Selected = 1
    Public Const ST_CJ_WaitingForHost = 2
    Public Const ST_CJ_Executing = 3
    Public Const ST_CJ_Paused = 4
    Public Const ST_CJ_Completed = 5


Public Const ST_PRJ_Pooled = 0
Public Const ST_PRJ_Settingup = 1
Public Const ST_PRJ_WaitingForHost = 2
Public Const ST_PRJ_Processing = 3
Public Const ST_PRJ_ProcessComplete = 4
Public Const ST_PRJ_Reserved = 5
Public Const ST_PRJ_Pausing = 6
Public Const ST_PRJ_Paused = 7
Public Const ST_PRJ_Stopping = 8
Public Const ST_PRJ_Aborting = 9

End Class
