using System;
using System.Runtime.InteropServices;

// Structs shared with the native engine (dshgemlib64.dll), passed by ref or read with
// Marshal.PtrToStructure. Sequential layout, 64-bit: every char*, array and pointer field is IntPtr.
// "char*[n]" = pointer to n string pointers; "int[n]" = pointer to n ints; "T*[n]" = pointer to n
// pointers to T; "-> T" = pointer to one T.
namespace ObdeLia
{
    /// SECS-II message: header values and the item bytes in buffer.
    [StructLayout(LayoutKind.Sequential)]
    public struct DshMessage
    {
        public int stream;
        public int function;
        public int wbit;
        public int length;      // bytes of item data in buffer (before D_InitItemPut: the buffer size)
        public IntPtr buffer;   // item data (SECS-II encoded)
        public int bufsize;     // capacity of buffer; set by D_InitItemPut / DshSetupMsgForSend
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct SYSTEMTIME
    {
        public ushort wYear;
        public ushort wMonth;
        public ushort wDayOfWeek;
        public ushort wDay;
        public ushort wHour;
        public ushort wMinute;
        public ushort wSecond;
        public ushort wMilliseconds;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TMSG_QUEUE_INFO
    {
        public uint trid;
        public DshMessage msg;
    }

    /// Engine message queue.
    [StructLayout(LayoutKind.Sequential)]
    public struct TDshList
    {
        public int max_list;
        public int wtime;       // wait time (ms)
        public int count;
        public IntPtr list;     // void*[max_list]
        public IntPtr sync;     // engine-owned lock/event
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TERR_INFO
    {
        public int errcode;
        public IntPtr errtext;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TBACKUP_INFO
    {
        public int rec_count;
        public IntPtr file_name;
        public IntPtr time_stamp;
        public int generation;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TBIN_DLIST
    {
        public int count;
        public IntPtr id_list;      // uint[count]
        public IntPtr name_list;    // char*[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TTEXT_DLIST
    {
        public int count;
        public IntPtr id_list;      // char*[count]
        public IntPtr name_list;    // char*[count]
    }

    // ---- variables (SV/DV/EC/V)

    /// TV_INFO, TEC_INFO and TSV_INFO have the same layout.
    [StructLayout(LayoutKind.Sequential)]
    public struct TV_INFO
    {
        public IntPtr name;
        public int format;
        public int asize;
        public int max_asize;
        public int min_asize;
        public IntPtr val;
        public IntPtr nominal;
        public IntPtr max;
        public IntPtr min;
        public int limitid_count;
        public int ce_count;
        public IntPtr ceid;         // int[ce_count]
        public IntPtr ce_name;      // char*[ce_count]
        public IntPtr units;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TEC_INFO
    {
        public IntPtr name;
        public int format;
        public int asize;
        public int max_asize;
        public int min_asize;
        public IntPtr val;
        public IntPtr nominal;
        public IntPtr max;
        public IntPtr min;
        public int limitid_count;
        public int ce_count;
        public IntPtr ceid;
        public IntPtr ce_name;
        public IntPtr units;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TSV_INFO
    {
        public IntPtr name;
        public int format;
        public int asize;
        public int max_asize;
        public int min_asize;
        public IntPtr val;
        public IntPtr nominal;
        public IntPtr max;
        public IntPtr min;
        public int limitid_count;
        public int ce_count;
        public IntPtr ceid;
        public IntPtr ce_name;
        public IntPtr units;
    }

    /// format 0 (list): value -> TV_VALUE_LIST.
    [StructLayout(LayoutKind.Sequential)]
    public struct TV_VALUE
    {
        public int format;
        public int asize;
        public IntPtr value;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TV_VALUE_LIST
    {
        public int count;
        public IntPtr vv_list;      // TV_VALUE*[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TEC_NAME
    {
        public uint ecid;
        public IntPtr name;
        public int format;
        public int asize;
        public IntPtr ecmin;
        public IntPtr ecmax;
        public IntPtr ecdef;
        public IntPtr units;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TEC_NAME_LIST
    {
        public int count;
        public IntPtr name_list;    // TEC_NAME*[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TSV_NAME_LIST
    {
        public int count;
        public IntPtr name_list;    // {uint vid; char* name; char* units}*[count]
    }

    // ---- limits

    [StructLayout(LayoutKind.Sequential)]
    public struct TLIMIT_INFO
    {
        public uint vid;
        public int format;
        public int asize;
        public int count;
        public IntPtr limit_id;     // int[count]
        public IntPtr upperdb;      // void*[count]
        public IntPtr lowerdb;      // void*[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TLIMIT_LIST
    {
        public int count;
        public IntPtr limit_list;   // TLIMIT_INFO*[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TLIMIT_ERR_INFO
    {
        public uint vid;
        public int lvack;
        public int lmt_count;
        public IntPtr limit_id;     // int[lmt_count]
        public IntPtr limitack;     // int[lmt_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TLIMIT_ERR_LIST
    {
        public int vlaack;
        public int err_count;
        public IntPtr limit_list;   // TLIMIT_ERR_INFO*[err_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TLIMIT_ID_INFO
    {
        public uint limit_id;
        public IntPtr upperdb;
        public IntPtr lowerdb;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TLIMIT_RSP_INFO
    {
        public uint vid;
        public IntPtr limit_min;
        public IntPtr limit_max;
        public IntPtr units;
        public int format;
        public int asize;
        public int limit_count;
        public IntPtr limitid_list; // TLIMIT_ID_INFO*[limit_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TLIMIT_RSP_LIST
    {
        public int vid_count;
        public IntPtr limit_list;   // TLIMIT_RSP_INFO*[vid_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TVLIMIT_EVENT_INFO
    {
        public uint vid;
        public IntPtr value;
        public int direction;
    }

    // ---- alarms, events, reports, trace

    [StructLayout(LayoutKind.Sequential)]
    public struct TAL_INFO
    {
        public uint alid;
        public IntPtr name;
        public int alcd;
        public IntPtr altx;
        public int enabled;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TAL_S5F1_INFO
    {
        public int alcd;
        public uint alid;
        public IntPtr altx;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TAL_S5F6_LIST
    {
        public int count;
        public IntPtr al_list;      // TAL_S5F1_INFO*[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TCE_INFO
    {
        public IntPtr name;
        public int ceed;            // 0 = disabled
        public int rp_count;
        public IntPtr rpid;         // int[rp_count]
        public IntPtr rpname;       // char*[rp_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TCE_LINK
    {
        public uint ceid;
        public int count;
        public IntPtr rpid_list;    // uint[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TCE_LIST
    {
        public int count;
        public IntPtr ce_list;      // TCE_LINK*[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TV_CONTENT
    {
        public uint vid;
        public int format;
        public int asize;
        public IntPtr dptr;         // format 0: TV_CONTENT*[asize]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRP_CONTENT
    {
        public uint rpid;
        public int v_count;
        public IntPtr v_list;       // TV_CONTENT*[v_count]
    }

    /// Event report (S6F11/S6F13/S6F15).
    [StructLayout(LayoutKind.Sequential)]
    public struct TCE_CONTENT
    {
        public uint dataid;
        public uint ceid;
        public int rp_count;
        public IntPtr rp_list;      // TRP_CONTENT*[rp_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRP_INFO
    {
        public IntPtr name;
        public int v_count;
        public IntPtr vid;          // int[v_count]
        public IntPtr vname;        // char*[v_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRP_DEFINE
    {
        public uint rpid;
        public int count;
        public IntPtr vid_list;     // uint[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRP_LIST
    {
        public int count;
        public IntPtr rp_list;      // TRP_DEFINE*[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TTRACE_INFO
    {
        public IntPtr trid;
        public IntPtr dsper;
        public int dsper_time;
        public int totsmp;
        public int repgsz;
        public int svid_count;
        public IntPtr svid_list;    // uint[svid_count]
    }

    /// format 0: sv -> TTRACE_SV*[asize].
    [StructLayout(LayoutKind.Sequential)]
    public struct TTRACE_SV
    {
        public int format;
        public int asize;
        public IntPtr sv;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TTRACE_DATA
    {
        public IntPtr trid;
        public int smpln;
        public IntPtr stime;
        public int count;
        public IntPtr sv_list;      // TTRACE_SV*[count]
    }

    // ---- spool

    [StructLayout(LayoutKind.Sequential)]
    public struct TSTRE_INFO
    {
        public int stream;
        public int f_count;
        public IntPtr func_list;    // int[f_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TSPOOL_INFO
    {
        public int s_count;
        public IntPtr stre_list;    // TSTRE_INFO*[s_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TSTRE_ERR_INFO
    {
        public int stream;
        public int strack;
        public int f_count;
        public IntPtr func_list;    // int[f_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TSPOOL_ERR_INFO
    {
        public int rsack;
        public int err_count;
        public IntPtr stre_list;    // TSTRE_ERR_INFO*[err_count]
    }

    // ---- remote commands

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCMD_PARA
    {
        public IntPtr cpname;
        public int cpval_fmt;
        public int cpval_size;
        public IntPtr cpval;        // cpval_fmt 0: TRCMD_PARA*[cpval_size]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCMD_INFO
    {
        public IntPtr rcmd;
        public int cp_count;
        public IntPtr list;         // TRCMD_PARA*[cp_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCMD_HERR_INFO
    {
        public int hcack;
        public int err_count;
        public IntPtr cpname_list;  // char*[err_count]
        public IntPtr cpack_list;   // int[err_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCMD_ERR_INFO
    {
        public int hcack;
        public int err_count;
        public IntPtr cpname_list;  // char*[err_count]
        public IntPtr cpack_list;   // int[err_count]
    }

    /// Enhanced command parameter. cp_fmt 0: cp_val -> TERCMD_PARA*[cp_size], either named
    /// parameters or (cp_name 0) plain values.
    [StructLayout(LayoutKind.Sequential)]
    public struct TERCMD_PARA
    {
        public IntPtr cp_name;
        public int cp_fmt;
        public int cp_size;
        public IntPtr cp_val;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TERCMD_INFO
    {
        public IntPtr objspec;
        public IntPtr rcmd;
        public int cp_count;
        public IntPtr cp_list;      // TERCMD_PARA*[cp_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TERCMD_HERR_INFO
    {
        public int hcack;
        public int err_count;
        public IntPtr cpname_list;  // char*[err_count]
        public IntPtr cepack_list;  // int[err_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TERCMD_ERR_INFO
    {
        public int hcack;
        public int err_count;
        public IntPtr cpname_list;  // char*[err_count]
        public IntPtr cepack_list;  // int[err_count]
    }

    // ---- carriers, ports, pods, substrates, reticles

    [StructLayout(LayoutKind.Sequential)]
    public struct TSLOT_INFO
    {
        public int slotid;
        public IntPtr mid;
        public IntPtr substid;
        public IntPtr substloc;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TCAR_INFO
    {
        public IntPtr carid;
        public int state;
        public int capacity;
        public IntPtr usage;
        public int map_status;
        public int id_status;
        public int acc_status;
        public IntPtr location;
        public int slot_count;
        public IntPtr slot_list;    // TSLOT_INFO*[slot_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TCACT_CONTENT
    {
        public int count;
        public IntPtr lotid;        // char*[count]
        public IntPtr substid;      // char*[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TCACT_SLOT_INFO
    {
        public int count;
        public IntPtr slot_list;    // int[count]
    }

    /// cattrdata by attr_index: char*, int value, -> TCACT_CONTENT or -> TCACT_SLOT_INFO.
    [StructLayout(LayoutKind.Sequential)]
    public struct TCACT_PARA
    {
        public int attr_index;
        public IntPtr cattrdata;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TCACT_INFO
    {
        public IntPtr carspec;
        public int ptn;
        public IntPtr caction;
        public int action_index;
        public int cp_count;
        public IntPtr cp_list;      // TCACT_PARA*[cp_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TCACT_ERR_INFO
    {
        public int caack;
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TACCESS_INFO
    {
        public int accessmode;
        public int port_count;
        public IntPtr port_list;    // int[port_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TACCESS_ERR_PORT
    {
        public int port;
        public int errcode;
        public IntPtr errtext;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TACCESS_ERR_INFO
    {
        public int caack;
        public int err_count;
        public IntPtr err_list;     // TACCESS_ERR_PORT*[err_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPORT_PARA
    {
        public IntPtr paramname;
        public int pval_fmt;
        public int pval_size;
        public IntPtr paramval;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPORT_INFO
    {
        public IntPtr portaction;
        public int ptn;
        public int pn_count;
        public IntPtr pn_list;      // TPORT_PARA*[pn_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPORTG_PARA
    {
        public IntPtr paramname;
        public int pval_fmt;
        public int pval_size;
        public IntPtr paramval;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPORTG_INFO
    {
        public IntPtr portgrpaction;
        public IntPtr portgrpname;
        public int pn_count;
        public IntPtr pn_list;      // TPORTG_PARA*[pn_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPACT_CONTENTMAP
    {
        public int count;
        public IntPtr slotid;       // char*[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPACT_SLOTMAP
    {
        public int count;
        public IntPtr slotmap;      // int[count]
    }

    /// attrdata by attr_index: int value, -> TPACT_CONTENTMAP or -> TPACT_SLOTMAP.
    [StructLayout(LayoutKind.Sequential)]
    public struct TPACT_PARA
    {
        public int attr_index;
        public IntPtr attrdata;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPACT_INFO
    {
        public int action_index;
        public IntPtr podid;
        public int ptn;
        public int attr_count;
        public IntPtr attr_list;    // TPACT_PARA*[attr_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPOD_INFO
    {
        public IntPtr podid;
        public int capacity;
        public IntPtr location;
        public int id_status;
        public int acc_status;
        public int lock_status;
        public int slotmap_status;
        public IntPtr slotmap;      // int[capacity]
        public IntPtr slotid;       // char*[capacity]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TSUBST_LOC_HIST
    {
        public int count;
        public IntPtr loc;          // char*[count]
        public IntPtr time_in;      // char*[count]
        public IntPtr time_out;     // char*[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TSUBST_INFO
    {
        public IntPtr substid;
        public IntPtr acquiredID;
        public IntPtr lotID;
        public IntPtr subst_locID;
        public IntPtr subst_source;
        public IntPtr subst_destination;
        public IntPtr batch_locID;
        public IntPtr subst_pos_in_batch;
        public int substIDstatus;
        public int material_status;
        public int subst_proc_state;
        public int subst_state;
        public int subst_loc_state;
        public int subst_usage;
        public int subst_type;
        public TSUBST_LOC_HIST hist;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRTC_INFO
    {
        public IntPtr rtcid;
        public int expo_count;
        public int q_time;
        public int id_status;
        public int alloc_status;
        public IntPtr location;
        public IntPtr rtc_type;
    }

    /// attrdata by attr_index: char*, int value, -> TPACT_CONTENTMAP or -> TPACT_SLOTMAP.
    [StructLayout(LayoutKind.Sequential)]
    public struct TRTC_ATTR_INFO
    {
        public IntPtr attrid;
        public int attr_index;
        public IntPtr attrdata;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRTC_PLACE_INST_INFO
    {
        public IntPtr ret_id;
        public IntPtr inst;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRTC_REMOVE_INST_INFO
    {
        public IntPtr ret_id;
        public IntPtr inst;
        public int attr_count;
        public IntPtr attr_list;    // TRTC_ATTR_INFO*[attr_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TS3F35_INFO
    {
        public IntPtr jobaction;
        public IntPtr podid;
        public int in_ptn;
        public int out_ptn;
        public int attr_count;
        public IntPtr attr_list;            // TRTC_ATTR_INFO*[attr_count]
        public int remove_inst_count;
        public IntPtr remove_inst_list;     // TRTC_REMOVE_INST_INFO*[remove_inst_count]
        public int place_inst_count;
        public IntPtr place_inst_list;      // TRTC_PLACE_INST_INFO*[place_inst_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TS3F36_ERR_INFO
    {
        public int rpmack;
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    // ---- process programs, recipes

    [StructLayout(LayoutKind.Sequential)]
    public struct TPP_INFO
    {
        public IntPtr ppid;
        public IntPtr name;
        public int state;
        public IntPtr ppbody;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPPID_LIST
    {
        public int count;
        public IntPtr ppid_list;    // char*[count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPPINQ_INFO
    {
        public IntPtr ppid;
        public uint length;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPP_PVS_LIST
    {
        public IntPtr ppid;
        public int err_count;
        public IntPtr ackc7a_list;  // int[err_count]
        public IntPtr seqnum_list;  // int[err_count]
        public IntPtr errw7_list;   // char*[err_count]
    }

    /// One formatted-program code with its parameters.
    [StructLayout(LayoutKind.Sequential)]
    public struct TFPP_CCODE
    {
        public int ccode_fmt;
        public int ccode_size;
        public int max_ccode_size;
        public IntPtr ccode;
        public int ppara_count;
        public IntPtr ppara_list;   // TFPP_PPARA*[ppara_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TFPP_PPARA
    {
        public int ppara_fmt;
        public int ppara_size;
        public int max_ppara_size;
        public IntPtr ppara;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TFPP_INFO
    {
        public IntPtr ppid;
        public IntPtr mdln;
        public IntPtr softrev;
        public IntPtr name;
        public int state;
        public int ccode_count;
        public IntPtr ccode_list;   // TFPP_CCODE*[ccode_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCP_PARA
    {
        public IntPtr rcpparnm;
        public int par_fmt;
        public int par_size;
        public IntPtr rcpparval;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCP_ATTR
    {
        public IntPtr attrid;
        public int fmt;
        public int size;
        public IntPtr val;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCP_INFO
    {
        public IntPtr rcpspec;
        public IntPtr name;
        public int state;
        public IntPtr rcpbody;
        public int para_count;
        public IntPtr para_list;    // TRCP_PARA*[para_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCP_ERR_INFO
    {
        public int rmack;
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCP_ACT_INFO
    {
        public IntPtr rmnsspec;
        public int rmnscmd;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCP_RENAME_INFO
    {
        public IntPtr rmnsspec;
        public IntPtr rmnewns;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCP_RETRIEVE_INFO
    {
        public IntPtr rcpspec;
        public int seccode;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCP_S15F8_INFO
    {
        public int rmack;
        public uint rmspace;
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCP_S15F10_INFO
    {
        public int rmack;
        public int rcpstat;
        public IntPtr rcpver;
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    /// Native TRCP_SECNM: a recipe section name with its attributes.
    [StructLayout(LayoutKind.Sequential)]
    public struct RecipeSectionName
    {
        public IntPtr rcpsecnm;
        public int attr_count;
        public IntPtr attr_list;    // TRCP_PARA*[attr_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRCP_S15F18_INFO
    {
        public int rmack;
        public int q_count;
        public int r_count;
        public IntPtr rcpbody;
        public IntPtr m_secnm;      // -> RecipeSectionName
        public int s_count;
        public IntPtr secnm_list;   // RecipeSectionName*[s_count]
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    // ---- control jobs, process jobs, objects

    [StructLayout(LayoutKind.Sequential)]
    public struct TOBJ_ATTR_INFO
    {
        public IntPtr attrid;
        public int attr_index;
        public IntPtr attrdata;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TOBJ_INFO
    {
        public IntPtr objid;
        public IntPtr objspec;
        public IntPtr objtype;
        public int attr_count;
        public IntPtr attr_list;    // TOBJ_ATTR_INFO*[attr_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TOBJ_ERR_INFO
    {
        public int objack;
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TOBJ_S14_ERR_INFO
    {
        public IntPtr objspec;
        public int objack;
        public int attr_count;
        public IntPtr attr_list;    // TOBJ_ATTR_INFO*[attr_count]
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    /// S14F1 GetAttr request.
    [StructLayout(LayoutKind.Sequential)]
    public struct TATTR_INFO
    {
        public IntPtr objspec;
        public IntPtr objtype;
        public int obj_count;
        public IntPtr objid_list;   // char*[obj_count]
        public int attr_count;
        public IntPtr attrid_list;  // char*[attr_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TCJ_TEXT_INFO
    {
        public int text_count;
        public IntPtr text_list;    // char*[text_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TCTRL_RULE
    {
        public IntPtr name;
        public int fmt;
        public int asize;
        public IntPtr value;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TOUT_RULE
    {
        public int status;
        public int fmt;
        public int asize;
        public IntPtr value;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TCTRL_SPEC
    {
        public IntPtr prjobid;
        public int ctrl_rule_count;
        public IntPtr ctrl_rule_list;   // TCTRL_RULE*[ctrl_rule_count]
        public int out_rule_count;
        public IntPtr out_rule_list;    // TOUT_RULE*[out_rule_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TMTRL_OUT_SPEC
    {
        public IntPtr src_carid;
        public int src_slot_count;
        public IntPtr src_slot_list;    // int[src_slot_count]
        public IntPtr dst_carid;
        public int dst_slot_count;
        public IntPtr dst_slot_list;    // int[dst_slot_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TMTRL_OUT_STAT
    {
        public int mtrl_status;
        public IntPtr carid;
        public int slot_count;
        public IntPtr slot_list;    // int[slot_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPAUSE_EVENT
    {
        public int ce_count;
        public IntPtr ceid_list;    // int[ce_count]
    }

    /// List of attribute payloads (TCTRL_SPEC, TMTRL_OUT_SPEC, TMTRL_OUT_STAT, ...).
    [StructLayout(LayoutKind.Sequential)]
    public struct TVOID_LIST
    {
        public int void_count;
        public IntPtr void_list;    // void*[void_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TCJ_CMD_INFO
    {
        public IntPtr ctljobid;
        public int cmd;
        public int cp_count;        // 0 or 1: the one parameter below
        public IntPtr cpname;
        public int cpval_fmt;
        public int cpval_size;
        public IntPtr cpval;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TCJ_CMD_ERR_INFO
    {
        public int acka;
        public IntPtr err_info;     // -> TERR_INFO, or 0 when there is no error
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPRJ_INFO
    {
        public IntPtr prjobid;
        public int mf;
        public int cj_index;
        public int m_count;
        public IntPtr mid_list;     // char*[m_count]
        public int car_count;
        public IntPtr car_list;     // TCAR_INFO*[car_count]
        public int prrecipemethod;
        public IntPtr rcp;          // -> TRCP_INFO
        public int prprocessstart;
        public int ceid_count;
        public IntPtr ceid_list;    // int[ceid_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPRJ_LIST
    {
        public int prj_count;
        public IntPtr prj_list;     // TPRJ_INFO*[prj_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPRJ_ERR_INFO
    {
        public int acka;
        public int prj_count;
        public IntPtr prj_list;     // char*[prj_count]
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPRJ_DEQ_INFO
    {
        public int prj_count;
        public IntPtr prj_list;     // char*[prj_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPRJ_DEQ_ERR_INFO
    {
        public int acka;
        public int prj_count;
        public IntPtr prj_list;     // char*[prj_count]
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPRJ_CMD_INFO
    {
        public IntPtr prjobid;
        public IntPtr cmd;
        public int cp_count;
        public IntPtr cp_list;      // TRCMD_PARA*[cp_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPRJ_CMD_ERR_INFO
    {
        public IntPtr prjobid;
        public int acka;
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPRJ_STATE_LIST
    {
        public int prj_count;
        public IntPtr prj_list;     // char*[prj_count]
        public IntPtr state_list;   // int[prj_count]
    }

    // ---- S14 object services

    /// Service parameter.
    [StructLayout(LayoutKind.Sequential)]
    public struct TGSV_PARA
    {
        public IntPtr spname;
        public int fmt;
        public int size;
        public IntPtr spval;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRACT_PARA
    {
        public IntPtr sp_name;
        public int sp_index;
        public IntPtr sp_val;       // char* or int value, by sp_index
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRACT_INFO
    {
        public int opid;
        public IntPtr objspec;
        public IntPtr action;
        public int action_index;
        public int sp_count;
        public IntPtr sp_list;      // TRACT_PARA*[sp_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TRACT_ERR_INFO
    {
        public int svcack;
        public uint linkid;
        public int sp_count;
        public IntPtr sp_list;      // TRACT_PARA*[sp_count]
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TS14F19_INFO
    {
        public uint opid;
        public IntPtr objspec;
        public IntPtr svcname;
        public int sp_count;
        public IntPtr sp_list;      // TGSV_PARA*[sp_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TS14F20_ERR_INFO
    {
        public int svcack;
        public uint linkid;
        public int sp_count;
        public IntPtr sp_list;      // TGSV_PARA*[sp_count]
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TS14F21_INFO
    {
        public uint opid;
        public uint linkid;
        public int sp_count;
        public IntPtr sp_list;      // TGSV_PARA*[sp_count]
        public int svcack;
        public int err_count;
        public IntPtr err_list;     // TERR_INFO*[err_count]
    }

    // ---- terminal services, engine

    [StructLayout(LayoutKind.Sequential)]
    public struct TTERMTEXT_INFO
    {
        public int tid;
        public int count;
        public IntPtr text_list;    // char*[count]
    }

    /// Default handler of a primary message.
    [StructLayout(LayoutKind.Sequential)]
    public struct TPRI_PRO_INFO
    {
        public int stream;
        public int function;
        public IntPtr func;         // handler function pointer
    }
}
