/*
 * Integer codes grouped into runs by name prefix, most counting up from 0, covering states, object
 * kinds, attribute indexes, actions, error codes, format selectors and reserved variable slots.
 * All are public const members, read as prilavel_const.NAME. The class has no fields and no
 * methods. Values repeat freely across groups: 0 is ERC_OK, ST_COMM_DISABLED, OBJ_ControlJob and
 * many more, so a number means something only together with the group it belongs to. C# copies
 * const values into calling code at compile time, so a changed value reaches other assemblies only
 * after they are rebuilt.
 */
namespace ObdeLia
{
	/// <summary>
	/// Const members cannot be reached through an instance, so creating a prilavel_const object
	/// gives access to nothing. Use the type name.
	/// </summary>
	public class prilavel_const
	{
		/// <summary>
		/// Two log modes, 0 and 1.
		/// </summary>
		public const int PRILAVEL_NORMAL_LOG = 0 ;
		public const int PRILAVEL_DAILY_LOG = 1 ;
		#region Constant value of MACRO
		//** Reserved Variable Num
		public const int CEX_RSV_COMMUNICATING	= 0 ;		//Too //Put tool in communication state
		public const int CEX_RSV_SPOOL_END		= 1 ;		//Tool //Spooling end toll 
		public const int CEX_RSV_LIMIT			= 2 ;		//Limitmonitoring report
	
		public const int ECX_RSV_MDLN				= 0 ;
		public const int ECX_RSV_SOFTREV			= 1 ;
		public const int ECX_RSV_SPOOL_MAX			= 2 ;
		public const int ECX_RSV_SPOOL_OVERWRITE	= 3 ;
		public const int ECX_RSV_INIT_COMMSTATE		= 4 ;
		public const int ECX_RSV_SPOOL_ENABLE		= 5 ;
	
		/// <summary>
		/// A table holding one entry per SVX_RSV slot needs SVX_RSV_LIMIT_DIR + 1 = 11 entries. In
		/// the same way, ECX needs ECX_RSV_SPOOL_ENABLE + 1 = 6 entries.
		/// </summary>
		public const int SVX_RSV_CLOCK				= 0 ;
		public const int SVX_RSV_COMMUNICATING		= 1 ;
		public const int SVX_RSV_SPOOL_STATE		= 2 ;
		public const int SVX_RSV_SPOOL_TOTAL		= 3 ;
		public const int SVX_RSV_SPOOL_ACTUAL		= 4 ;
		public const int SVX_RSV_SPOOL_STIME		= 5 ;
		public const int SVX_RSV_SPOOL_FTIME		= 6 ;
		public const int SVX_RSV_LIMIT_VID			= 7 ;
		public const int SVX_RSV_LIMIT_DVVAL		= 8 ;
		public const int SVX_RSV_LIMIT_ID			= 9 ;
		public const int SVX_RSV_LIMIT_DIR			= 10 ;
	
		/// <summary>
		/// Communication states run from 0 to 5. The ST_LIMIT_ group below shares the ST_ prefix
		/// and reuses 0 to 2, so the prefix alone does not tell the two groups apart.
		/// </summary>
		public const int ST_COMM_DISABLED 			= 0;
		public const int ST_COMM_ENABLED			= 1;
		public const int ST_NOT_COMMUNICATING		= 2;
		public const int ST_WAIT_CRA				= 3;
		public const int ST_WAIT_DELAY				= 4;
		public const int ST_COMMUNICATING			= 5;
	
		public const int RP_ATTR_V					= 0;
		public const int RP_ATTR_SV					= 1;
		public const int RP_ATTR_EC					= 2;
	
		public const int ST_LIMIT_RESET	= 0;
		public const int ST_LIMIT_IN_RANGE	= 1;
		public const int ST_LIMIT_OUT_RANGE	= 2;
	
		public const int DIR_LIMIT_UP	= 0;
		public const int DIR_LIMIT_DOWN	= 1;
	
		/// <summary>
		/// Four CAR_ groups follow, each numbered 0 to 3: usage, ID status, access status and
		/// slot-map status. CAR_PRODUCT, CAR_ID_NOT_READ, CAR_NOT_ACCESSED and CAR_SMAP_NOTREAD are
		/// all 0.
		/// </summary>
		public const int CAR_PRODUCT	=	0;
		public const int CAR_TEST	=	1;
		public const int CAR_DUMMY	=	2;
		public const int CAR_FILLER	=	3;
	
		public const int CAR_ID_NOT_READ	=	0;
		public const int CAR_ID_READ	=	1;
		public const int CAR_ID_VER_OK	=	2;
		public const int CAR_ID_VER_FAIL	=	3;
	
	
		public const int CAR_NOT_ACCESSED	=	0;
		public const int CAR_IN_ACCESS		=	1;
		public const int CAR_COMPLETE	=	2;
		public const int CAR_STOPPED	=	3;
	
	
		public const int	CAR_SMAP_NOTREAD	=	0;
		public const int	CAR_SMAP_READ	=	1;
		public const int	CAR_SMAP_VER_OK	=	2;
		public const int	CAR_SMAP_VER_FAILED	=	3;
	
	
		/// <summary>
		/// Codes run from 0 to 11 with ERC_OK as 0, so a test against ERC_OK covers all eleven
		/// error values, ERC_OBJ_BUSY_ERROR (11) included.
		/// </summary>
		public const int	ERC_OK	=	0;
		public const int ERC_OBJ_ERROR	=	1;
		public const int ERC_TARGET_OBJ_ERROR	=	2;
		public const int ERC_OBJ_INSTANCE_ERROR	=	3;
		public const int ERC_OBJ_ATTR_ERROR	=	4;
		public const int ERC_OBJ_RO_ERROR	=	5;
		public const int ERC_OBJ_TYPE_ERROR	=	6;
		public const int ERC_OBJ_ATTRVAL_ERROR	=	7;
		public const int ERC_SYNTAX_ERROR	=	8;
		public const int ERC_OBJ_CHECK_ERROR	=	9;
		public const int ERC_INVALID		=	10;
		public const int ERC_OBJ_BUSY_ERROR	=	11;
	
		/// <summary>
		/// Object kinds 0 to 2. The ATTR_ groups that follow each restart at 0, so ATTR_CJ_State,
		/// ATTR_CarIdStatus and ATTR_SubstIdStatus are all 0. An ATTR_ value alone does not
		/// identify the object kind.
		/// </summary>
		public const int OBJ_ControlJob	=	0;
		public const int OBJ_Carrier		=	1;
		public const int OBJ_Substrate	=	2;
		
		public const int ATTR_CJ_State			=	0;
	
	
		public const int ATTR_CarIdStatus		=	0;
		public const int ATTR_CarAccessStatus	=	1;
		public const int ATTR_CarSlotMapStatus	=	2;
		public const int ATTR_CarlocationID		=	3;
		 
		public const int ATTR_SubstIdStatus		=	0;
		public const int ATTR_SubstLocId		=	1;
		public const int ATTR_SubstMid			=	2;
	
		 
		/// <summary>
		/// Actions 0 to 11. The attribute indexes at CA_ObjType share the CA_ prefix and restart at
		/// 0 (0 to 10), so CA_Bind and CA_ObjType are equal.
		/// </summary>
		public const int CA_Bind						=	0;
		public const int CA_CancelBind					=	1;
		public const int CA_CancelCarrier				=	2;
		public const int CA_CancelCarrierAtPort			=	3;
		public const int CA_CancelCarrierNotification	=	4;
		public const int CA_CancelCarrierOut			=	5;
		public const int CA_CarrierIn					=	6;
		public const int CA_CarrierNotification			=	7;
		public const int CA_CarrierOut					=	8;
		public const int CA_CarrierReCreate				=	9;
		public const int CA_CarrierRelease				=	10;
		public const int CA_ProceedWithCarrier			=	11;
		
		public const int	CA_ObjType					=0;
		public const int	CA_ObjId					=1;
		public const int	CA_Capacity					=2;
		public const int	CA_CarrierAccessingStatus	=3;
		public const int	CA_CarrierIDStatus			=4;
		public const int	CA_ContentMap				=5;
		public const int	CA_LocationID				=6;
		public const int	CA_SlotMap					=7;
		public const int	CA_SlotMapStatus			=8;
		public const int	CA_SubStrateCount			=9;
		public const int	CA_Usage					=10;
		
	
		/// <summary>
		/// Pod actions run from 0 to 19. Pod attributes start again at 0 with POD_ObjType, and the
		/// later POD_ST_, POD_ACC_, POD_LOCK_ and POD_SLOTMAP_ groups also restart at 0.
		/// </summary>
		public const int POD_Bind						=	0;
		public const int POD_CancelPod					=	1;
		public const int POD_CancelPodNotification		=	2;
		public const int POD_CancelPodOut				=	3;
		public const int POD_CancelPodAtPort			=	4;
		public const int POD_CancelBind					=	5;
		public const int POD_Clamp						=	6;
		public const int POD_ClosePod					=	7;
		public const int POD_IndexDown					=	8;
		public const int POD_IndexUp					=	9;
		public const int POD_OpenPod					=	10;
		public const int POD_PodComplete				=	11;
		public const int POD_PodIn						=	12;
		public const int POD_PodNotification			=	13;
		public const int POD_PodOut						=	14;
		public const int POD_PodRelease					=	15;
		public const int POD_PodTagReadData				=	16;
		public const int POD_PodTagWriteData			=	17;
		public const int POD_ProceedWithPod				=	18;
		public const int POD_Unclamp					=	19;
	
		public const int	POD_ObjType						=0;
		public const int	POD_ObjId						=1;
		public const int	POD_Capacity					=2;
		public const int	POD_ReticlePodAccessingStatus	=3;
		public const int	POD_PodIDStatus					=4;
		public const int	POD_ContentMap					=5;
		public const int	POD_ReticlePodLocationID		=6;
		public const int	POD_ReticlePodLockingStatus		=7;
		public const int	POD_SlotMap						=8;
		public const int	POD_SlotMapStatus				=9;
	
	
		/// <summary>
		/// The RTC_ group at RTC_CancelMoveReticle uses the same numbers 0 to 4 for the same five
		/// names. SVCR_ProceedWithReticle (5) has no RTC_ counterpart. SVCRP_ and RTCPN_ likewise
		/// match 0 to 5.
		/// </summary>
		public const int SVCR_CancelMoveReticle		=	0;
		public const int SVCR_MoveReticle			=	1;
		public const int SVCR_OkToUseReticle		=	2;
		public const int SVCR_RejectReticle			=	3;
		public const int SVCR_Re_qualifyReticle		=	4;
		public const int SVCR_ProceedWithReticle	=	5;
	
		
	
		public const int SVCRP_ReticleID					=0;	
		public const int SVCRP_PortID						=1;	
		public const int SVCRP_DestinationLocation			=2;
		public const int SVCRP_SourceLocation				=3;	
		public const int SVCRP_QualificationIntervalTime	=4;
		public const int SVCRP_Status						=5;
	
		public const int RCPST_SETUP   =0;
		public const int RCPST_READY   =1;
		public const int RCPST_SELECTING   =2;
		public const int RCPST_STOP   =3;
	
		/// <summary>
		/// Process states 0 to 9, from PRST_QUEUED to PRST_ABORTING.
		/// </summary>
		public const int PRST_QUEUED	=	0;
		public const int PRST_SETTING_UP	=	1;
		public const int PRST_WAITING_FOR_START	=	2;
		public const int PRST_PROCESSING		=3;
		public const int PRST_PROCESS_COMPLETE	=	4;
		public const int PRST_RESERVED			=5;
		public const int PRST_PAUSING			=6;
		public const int PRST_PAUSED			=7;
		public const int PRST_STOPPING			=8;
		public const int PRST_ABORTING			=9;
	
		/// <summary>
		/// These two start at 13, not 0.
		/// </summary>
		public const int MF_CARRIER	=	13;
		public const int MF_MATERIAL	=	14;
		
	
		/// <summary>
		/// The EN_ prefix holds two runs: 0 to 2, then 0 to 11 again from EN_ObjID. EN_ControlJob
		/// and EN_ObjID are both 0.
		/// </summary>
		public const int EN_ControlJob							=	0;
		public const int EN_Substrate							=	1;
		public const int EN_xxx2								=	2;
	
		public const int EN_ObjID								=0;	
		public const int EN_CarrierInputSpec					=1;
		public const int EN_CurrentPRJob						=2;
		public const int EN_DataCollectionPlan					=3;
		public const int EN_MtrlOutByStatus						=4;
		public const int EN_MtrlOutSpec							= 5;
		public const int EN_PauseEvent							= 6;
		public const int EN_ProcessingCtrlSpec					= 7;
		public const int EN_ProcessingOrderMgmt					= 8;
		public const int EN_PRJobStatusList						= 9;
		public const int EN_StartMethod							= 10;
		public const int EN_State								= 11;
	
		/// <summary>
		/// Numbered from 1, so 0 matches none of these commands. An array indexed directly by them
		/// needs CJ_CJHOQ + 1 = 9 slots, with slot 0 unused.
		/// </summary>
		public const int CJ_Start				=1;
		public const int CJ_Pause				=2;
		public const int CJ_Resume				=3;
		public const int CJ_Cancel				=4;
		public const int CJ_Deselect			=5;
		public const int CJ_Stop				=6;
		public const int CJ_Abort				=7;
		public const int CJ_CJHOQ				=8;
	
		/// <summary>
		/// Runs from 16 to 29, 14 values. A zero-based table needs an offset: SO_SubstUsage −
		/// SO_ObjID = 29 − 16 = 13 is the last index.
		/// </summary>
		public const int SO_ObjID				= 16;
		public const int SO_AcquiredID			= 17;
		public const int SO_BatchLocID			= 18;
		public const int SO_LotID				= 19;
		public const int SO_MaterialStatus		= 20;
		public const int SO_SubstDestination	= 21;
		public const int SO_SubstHistory		= 22;
		public const int SO_SubstIDStatus		= 23;
		public const int SO_SubstLocID			= 24;
		public const int SO_SubstProcState		= 25;
		public const int SO_SubstSource			= 26;
		public const int SO_SubstState			= 27;
		public const int SO_SubstType			= 28;
		public const int SO_SubstUsage			= 29;
	
		/// <summary>
		/// Also numbered from 1, ending at 4.
		/// </summary>
		public const int SC_CancelSubstrate			= 1;
		public const int SC_ChangeSubstrateState	= 2;
		public const int SC_ProceedWithSubstrate	= 3;
		public const int SC_UpdateSubstrateObject	= 4;
	
	
		public const int RTC_CancelMoveReticle	=	0;
		public const int RTC_MoveReticle		=	1;
		public const int RTC_OktoUseReticle		=	2;
		public const int RTC_RejectReticle		=	3;
		public const int RTC_Re_qualifyReticle	=	4;
	
		public const int RTCPN_ReticleID						=	0;
		public const int RTCPN_PortID							=1;
		public const int RTCPN_DestinationLocation				=2;
		public const int RTCPN_SourceLocation					=3;
		public const int RTCPN_QualificationIntervalTime		=4;
		public const int RTCPN_Status							=5;
	
		/// <summary>
		/// 65536 is 2^16. The unit is not fixed here. EI_NO_FILE, at 100, sits outside every other
		/// run.
		/// </summary>
		public const int	LIST_BUFF_SIZE	=	65536;
		public const int	EI_NO_FILE	= 100;
	
		/// <summary>
		/// Numbered 0 to 10. This group is separate from ERC_ despite the shared suffix, and
		/// CMD_ERC_abort equals ERC_OK.
		/// </summary>
		public const int CMD_ERC_abort		=	0;
		public const int CMD_ERC_cancel		=	1;
		public const int CMD_ERC_infoupdate	=	2;
		public const int CMD_ERC_pause		=	3;
		public const int CMD_ERC_resume		=	4;
		public const int CMD_ERC_stage		=	5;
		public const int CMD_ERC_stagedelete	=6;
		public const int CMD_ERC_transfer	=	7;
		public const int CMD_ERC_pp_select	=	8;
		public const int CMD_ERC_start		=	9;
		public const int CMD_ERC_stop		=	10;
			
		/// <summary>
		/// Reticle states 0 to 7. RTC_NOT_ALLOCATED and RTC_ALLOCATED share the RTC_ prefix with
		/// the reticle actions and overlap them at 0 and 1.
		/// </summary>
		public const int RTC_ST_RETICLE_NOT_PRESENT  =	0;
		public const int RTC_ST_WAITING_QUALIFICATION  =	1;
		public const int RTC_ST_READING_ID   =	2;
		public const int RTC_ST_QUALIFIED   =	3;
		public const int RTC_ST_IN_USE   =	4;
		public const int RTC_ST_REJECTED   =	5;
		public const int RTC_ST_RETICLE_WAITING_FOR_HOST   =	6;
		public const int RTC_ST_PARTICLE_INSPECTION  =	7;
	
		public const int RTC_NOT_ALLOCATED   =	0;
		public const int RTC_ALLOCATED  =	1;
	
		public const int POD_ST_ID_NOT_READ  =	0;
		public const int POD_ST_WAITING_FOR_HOST   =	1;
		public const int POD_ST_VERIFICATION_OK  =	2;
		public const int POD_ST_VAERIFICATION_FAILED  =	3;
	
		public const int POD_ACC_NOT_AVAILABLE  =	0;
		public const int POD_ACC_AVAILABLE   =	1;
		public const int POD_ACC_IN_ACCESS   =	2;
		public const int POD_ACC_COMPLETE   =	3;
	
		public const int POD_LOCK_NOT_LOCKED =	0;
		public const int POD_LOCK_RELEASED_AND_LOCKED   =	1;
		public const int POD_LOCK_HOLD  =	2;
	
		/// <summary>
		/// POD_SLOTMAP_ values describe slot contents (0–2), while POD_SLOTMAP_ST_ values just
		/// below describe verification status (0–3).
		/// </summary>
		public const int POD_SLOTMAP_UNDEFINED   =	0;
		public const int POD_SLOTMAP_EMPTY  =	1;
		public const int POD_SLOTMAP_OCCUPIED  =	2;
	
		public const int POD_SLOTMAP_ST_NOT_READ  =	0;
		public const int POD_SLOTMAP_ST_WAITING_FOR_HOST  =	1;
		public const int POD_SLOTMAP_ST_VERIFICATION_OK  =	2;
		public const int POD_SLOTMAP_ST_VERIFICATION_FAILED  =	3;
	
		#endregion
	
	
		#region defines
		/// <summary>
		/// Contiguous from 0 to 17, 18 values in all. A table indexed by them needs X_FMT_ERRCODE +
		/// 1 = 18 entries.
		/// </summary>
		public const int	  X_FMT_ALID		=0	;
		public const int	X_FMT_VID			=1;
		public const int	X_FMT_ECID			=2	;
		public const int	  X_FMT_DVID		=3	;
		public const int	  X_FMT_SVID		=4	;
		public const int	  X_FMT_LIMITID		=5	;
		public const int	  X_FMT_TRID		=6	;
		public const int	  X_FMT_SMPLN		=7	;
		public const int	  X_FMT_RPID		=8	;
		public const int	  X_FMT_CEID		=9	;
		public const int	  X_FMT_DATAID		=10	;
		public const int	  X_FMT_PPID		=11	;
		public const int	  X_FMT_PPBODY		=12	;
		public const int	  X_FMT_LENGTH		=13	;
		public const int	X_FMT_PTN			=14	;
		public const int	  X_FMT_DATALENGTH		=15	;
		public const int	  X_FMT_OPID		=16	;
		public const int	  X_FMT_ERRCODE		=17	;
	
		#endregion
	}
}
