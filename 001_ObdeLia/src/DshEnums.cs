namespace ObdeLia
{
    /// <summary>
    /// Reserved CEID slots of DshEquipment.set_reserved_ceid.
    /// </summary>
    public enum e_rsvd_ceid
    {
        DCP_TEST_PROCESS_COMPLETE = 0,
        DCP_POWER_ON = 1,
        DCP_OFFLINE_TO_ONLINE = 2,
    }

    /// <summary>
    /// Reserved ECID slots of DshEquipment.set_reserved_ecid.
    /// </summary>
    public enum e_rsvd_ecid
    {
        DCP_ALARM_ENABLE = 0,
        DCP_CLOCK_TYPE = 1,
        DCP_PRODUCTION_STATUS = 2,
        DCP_RECIPE_SOURCE = 3,
        DCP_PACKAGE_TYPE_OF_PPID = 4,
        DCP_CHAMBER_STATUS = 5,
    }

    /// <summary>
    /// Reserved SVID slots of DshEquipment.set_reserved_svid.
    /// </summary>
    public enum e_rsvd_svid
    {
        DCP_CLOCK = 0,
        DCP_SW_VERSION = 1,
        DCP_RECIPE_TABLE = 2,
        DCP_MATERIAL_STATUS = 3,
        DCP_NORMAL_LIST = 4,
        DCP_NORMAL_LIST_RECIPE = 5,
        DCP_PROCESS_TIME_AVE = 6,
        DCP_TM_PRESSURE = 7,
        DCP_SVID_VALID_DATA = 8,
        SVID_300_COMPONENT_UPTIME = 9,
        DCP_SYSTEM_TIME_NANO = 10,
    }

    /// <summary>
    /// Carrier attribute indexes of S3F17 (the same numbers as prilavel_const.CA_ObjType..CA_Usage).
    /// </summary>
    public enum e_attr_index
    {
        OBJTYPE = 0,
        OBJID = 1,
        CAPACITY = 2,
        CAR_ACC_STATUS = 3,
        ID_STATUS = 4,
        CONTENT_MAP = 5,
        LOCATION = 6,
        SLOT_MAP = 7,
        MAP_STATUS = 8,
        SUBST_COUNT = 9,
        USAGE = 10,
    }

    /// <summary>
    /// Control job attribute indexes (the same numbers as prilavel_const.EN_ObjID..EN_StartMethod).
    /// </summary>
    public enum DshCjAttr
    {
        ctrl_job_id = 0,
        carr_id_list = 1,
        slot_list = 2,
        process_program_id = 3,
        material_out_status = 4,
        material_out_spec = 5,
        pause_event = 6,
        proc_control_spec = 7,
        ordered_mgmt_flag = 8,
        prj_state_list = 9,
        start_method_flag = 10,
    }

    /// <summary>
    /// How TRACT_PARA.sp_val is read: text pointer or a number held in the pointer.
    /// </summary>
    public enum TRACT_PARA_TYPE
    {
        STRING_TYPE = 0,
        U4_TYPE = 1,
        STRING_OR_U4_TYPE = 2,
        STRING_OR_LIST_TYPE = 3,
        U4_OR_LIST_TYPE = 4,
        LIST_TYPE = 5,
    }

    public enum TRACT_PINDEX
    {
        SP_CARRIERLOCID = 0,
        SP_SLOTLIST = 1,
        SP_OVERRIDEDISABLE = 2,
        SP_CJID = 3,
        SP_RETICLEID = 4,
        SP_EXPO_COUNT = 5,
    }

    /// <summary>
    /// Reticle transfer job attribute indexes of S3F35 (TRTC_ATTR_INFO.attr_index).
    /// </summary>
    public enum TRTC_ATTRINDEX
    {
        ATTR_CHUCKID = 0,
        ATTR_RECIPEID = 1,
        ATTR_SETCOUNT = 2,
        ATTR_RETURNMODE = 3,
        ATTR_OVERRIDE = 4,
        ATTR_SLOTMAP = 5,
        ATTR_JOBID = 6,
        ATTR_SLOTCALLIST = 7,
        ATTR_CAL_SLOTMAP = 8,
        ATTR_POD_TRANFLAG = 9,
    }
}
