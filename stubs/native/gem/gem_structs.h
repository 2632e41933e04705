/*
 * Stand-in for the native GEM engine dshgemlib64.dll: the structs it shares with ObdeLia,
 * field for field as 001_ObdeLia/src/interop_structs.cs declares them (sequential, 64-bit).
 */
#ifndef GEM_STRUCTS_H
#define GEM_STRUCTS_H
#include <stdint.h>

typedef struct {
	int32_t stream;
	int32_t function;
	int32_t wbit;
	int32_t length;
	void *buffer;
	int32_t bufsize;
} DshMessage;
typedef struct {
	uint16_t wYear;
	uint16_t wMonth;
	uint16_t wDayOfWeek;
	uint16_t wDay;
	uint16_t wHour;
	uint16_t wMinute;
	uint16_t wSecond;
	uint16_t wMilliseconds;
} SYSTEMTIME;
typedef struct {
	uint32_t trid;
	DshMessage msg;
} TMSG_QUEUE_INFO;
typedef struct {
	int32_t max_list;
	int32_t wtime;
	int32_t count;
	void *list;
	void *sync;
} TDshList;
typedef struct {
	int32_t errcode;
	void *errtext;
} TERR_INFO;
typedef struct {
	int32_t rec_count;
	void *file_name;
	void *time_stamp;
	int32_t generation;
} TBACKUP_INFO;
typedef struct {
	int32_t count;
	void *id_list;
	void *name_list;
} TBIN_DLIST;
typedef struct {
	int32_t count;
	void *id_list;
	void *name_list;
} TTEXT_DLIST;
typedef struct {
	void *name;
	int32_t format;
	int32_t asize;
	int32_t max_asize;
	int32_t min_asize;
	void *val;
	void *nominal;
	void *max;
	void *min;
	int32_t limitid_count;
	int32_t ce_count;
	void *ceid;
	void *ce_name;
	void *units;
} TV_INFO;
typedef struct {
	void *name;
	int32_t format;
	int32_t asize;
	int32_t max_asize;
	int32_t min_asize;
	void *val;
	void *nominal;
	void *max;
	void *min;
	int32_t limitid_count;
	int32_t ce_count;
	void *ceid;
	void *ce_name;
	void *units;
} TEC_INFO;
typedef struct {
	void *name;
	int32_t format;
	int32_t asize;
	int32_t max_asize;
	int32_t min_asize;
	void *val;
	void *nominal;
	void *max;
	void *min;
	int32_t limitid_count;
	int32_t ce_count;
	void *ceid;
	void *ce_name;
	void *units;
} TSV_INFO;
typedef struct {
	int32_t format;
	int32_t asize;
	void *value;
} TV_VALUE;
typedef struct {
	int32_t count;
	void *vv_list;
} TV_VALUE_LIST;
typedef struct {
	uint32_t ecid;
	void *name;
	int32_t format;
	int32_t asize;
	void *ecmin;
	void *ecmax;
	void *ecdef;
	void *units;
} TEC_NAME;
typedef struct {
	int32_t count;
	void *name_list;
} TEC_NAME_LIST;
typedef struct {
	int32_t count;
	void *name_list;
} TSV_NAME_LIST;
typedef struct {
	uint32_t vid;
	int32_t format;
	int32_t asize;
	int32_t count;
	void *limit_id;
	void *upperdb;
	void *lowerdb;
} TLIMIT_INFO;
typedef struct {
	int32_t count;
	void *limit_list;
} TLIMIT_LIST;
typedef struct {
	uint32_t vid;
	int32_t lvack;
	int32_t lmt_count;
	void *limit_id;
	void *limitack;
} TLIMIT_ERR_INFO;
typedef struct {
	int32_t vlaack;
	int32_t err_count;
	void *limit_list;
} TLIMIT_ERR_LIST;
typedef struct {
	uint32_t limit_id;
	void *upperdb;
	void *lowerdb;
} TLIMIT_ID_INFO;
typedef struct {
	uint32_t vid;
	void *limit_min;
	void *limit_max;
	void *units;
	int32_t format;
	int32_t asize;
	int32_t limit_count;
	void *limitid_list;
} TLIMIT_RSP_INFO;
typedef struct {
	int32_t vid_count;
	void *limit_list;
} TLIMIT_RSP_LIST;
typedef struct {
	uint32_t vid;
	void *value;
	int32_t direction;
} TVLIMIT_EVENT_INFO;
typedef struct {
	uint32_t alid;
	void *name;
	int32_t alcd;
	void *altx;
	int32_t enabled;
} TAL_INFO;
typedef struct {
	int32_t alcd;
	uint32_t alid;
	void *altx;
} TAL_S5F1_INFO;
typedef struct {
	int32_t count;
	void *al_list;
} TAL_S5F6_LIST;
typedef struct {
	void *name;
	int32_t ceed;
	int32_t rp_count;
	void *rpid;
	void *rpname;
} TCE_INFO;
typedef struct {
	uint32_t ceid;
	int32_t count;
	void *rpid_list;
} TCE_LINK;
typedef struct {
	int32_t count;
	void *ce_list;
} TCE_LIST;
typedef struct {
	uint32_t vid;
	int32_t format;
	int32_t asize;
	void *dptr;
} TV_CONTENT;
typedef struct {
	uint32_t rpid;
	int32_t v_count;
	void *v_list;
} TRP_CONTENT;
typedef struct {
	uint32_t dataid;
	uint32_t ceid;
	int32_t rp_count;
	void *rp_list;
} TCE_CONTENT;
typedef struct {
	void *name;
	int32_t v_count;
	void *vid;
	void *vname;
} TRP_INFO;
typedef struct {
	uint32_t rpid;
	int32_t count;
	void *vid_list;
} TRP_DEFINE;
typedef struct {
	int32_t count;
	void *rp_list;
} TRP_LIST;
typedef struct {
	void *trid;
	void *dsper;
	int32_t dsper_time;
	int32_t totsmp;
	int32_t repgsz;
	int32_t svid_count;
	void *svid_list;
} TTRACE_INFO;
typedef struct {
	int32_t format;
	int32_t asize;
	void *sv;
} TTRACE_SV;
typedef struct {
	void *trid;
	int32_t smpln;
	void *stime;
	int32_t count;
	void *sv_list;
} TTRACE_DATA;
typedef struct {
	int32_t stream;
	int32_t f_count;
	void *func_list;
} TSTRE_INFO;
typedef struct {
	int32_t s_count;
	void *stre_list;
} TSPOOL_INFO;
typedef struct {
	int32_t stream;
	int32_t strack;
	int32_t f_count;
	void *func_list;
} TSTRE_ERR_INFO;
typedef struct {
	int32_t rsack;
	int32_t err_count;
	void *stre_list;
} TSPOOL_ERR_INFO;
typedef struct {
	void *cpname;
	int32_t cpval_fmt;
	int32_t cpval_size;
	void *cpval;
} TRCMD_PARA;
typedef struct {
	void *rcmd;
	int32_t cp_count;
	void *list;
} TRCMD_INFO;
typedef struct {
	int32_t hcack;
	int32_t err_count;
	void *cpname_list;
	void *cpack_list;
} TRCMD_HERR_INFO;
typedef struct {
	int32_t hcack;
	int32_t err_count;
	void *cpname_list;
	void *cpack_list;
} TRCMD_ERR_INFO;
typedef struct {
	void *cp_name;
	int32_t cp_fmt;
	int32_t cp_size;
	void *cp_val;
} TERCMD_PARA;
typedef struct {
	void *objspec;
	void *rcmd;
	int32_t cp_count;
	void *cp_list;
} TERCMD_INFO;
typedef struct {
	int32_t hcack;
	int32_t err_count;
	void *cpname_list;
	void *cepack_list;
} TERCMD_HERR_INFO;
typedef struct {
	int32_t hcack;
	int32_t err_count;
	void *cpname_list;
	void *cepack_list;
} TERCMD_ERR_INFO;
typedef struct {
	int32_t slotid;
	void *mid;
	void *substid;
	void *substloc;
} TSLOT_INFO;
typedef struct {
	void *carid;
	int32_t state;
	int32_t capacity;
	void *usage;
	int32_t map_status;
	int32_t id_status;
	int32_t acc_status;
	void *location;
	int32_t slot_count;
	void *slot_list;
} TCAR_INFO;
typedef struct {
	int32_t count;
	void *lotid;
	void *substid;
} TCACT_CONTENT;
typedef struct {
	int32_t count;
	void *slot_list;
} TCACT_SLOT_INFO;
typedef struct {
	int32_t attr_index;
	void *cattrdata;
} TCACT_PARA;
typedef struct {
	void *carspec;
	int32_t ptn;
	void *caction;
	int32_t action_index;
	int32_t cp_count;
	void *cp_list;
} TCACT_INFO;
typedef struct {
	int32_t caack;
	int32_t err_count;
	void *err_list;
} TCACT_ERR_INFO;
typedef struct {
	int32_t accessmode;
	int32_t port_count;
	void *port_list;
} TACCESS_INFO;
typedef struct {
	int32_t port;
	int32_t errcode;
	void *errtext;
} TACCESS_ERR_PORT;
typedef struct {
	int32_t caack;
	int32_t err_count;
	void *err_list;
} TACCESS_ERR_INFO;
typedef struct {
	void *paramname;
	int32_t pval_fmt;
	int32_t pval_size;
	void *paramval;
} TPORT_PARA;
typedef struct {
	void *portaction;
	int32_t ptn;
	int32_t pn_count;
	void *pn_list;
} TPORT_INFO;
typedef struct {
	void *paramname;
	int32_t pval_fmt;
	int32_t pval_size;
	void *paramval;
} TPORTG_PARA;
typedef struct {
	void *portgrpaction;
	void *portgrpname;
	int32_t pn_count;
	void *pn_list;
} TPORTG_INFO;
typedef struct {
	int32_t count;
	void *slotid;
} TPACT_CONTENTMAP;
typedef struct {
	int32_t count;
	void *slotmap;
} TPACT_SLOTMAP;
typedef struct {
	int32_t attr_index;
	void *attrdata;
} TPACT_PARA;
typedef struct {
	int32_t action_index;
	void *podid;
	int32_t ptn;
	int32_t attr_count;
	void *attr_list;
} TPACT_INFO;
typedef struct {
	void *podid;
	int32_t capacity;
	void *location;
	int32_t id_status;
	int32_t acc_status;
	int32_t lock_status;
	int32_t slotmap_status;
	void *slotmap;
	void *slotid;
} TPOD_INFO;
typedef struct {
	int32_t count;
	void *loc;
	void *time_in;
	void *time_out;
} TSUBST_LOC_HIST;
typedef struct {
	void *substid;
	void *acquiredID;
	void *lotID;
	void *subst_locID;
	void *subst_source;
	void *subst_destination;
	void *batch_locID;
	void *subst_pos_in_batch;
	int32_t substIDstatus;
	int32_t material_status;
	int32_t subst_proc_state;
	int32_t subst_state;
	int32_t subst_loc_state;
	int32_t subst_usage;
	int32_t subst_type;
	TSUBST_LOC_HIST hist;
} TSUBST_INFO;
typedef struct {
	void *rtcid;
	int32_t expo_count;
	int32_t q_time;
	int32_t id_status;
	int32_t alloc_status;
	void *location;
	void *rtc_type;
} TRTC_INFO;
typedef struct {
	void *attrid;
	int32_t attr_index;
	void *attrdata;
} TRTC_ATTR_INFO;
typedef struct {
	void *ret_id;
	void *inst;
} TRTC_PLACE_INST_INFO;
typedef struct {
	void *ret_id;
	void *inst;
	int32_t attr_count;
	void *attr_list;
} TRTC_REMOVE_INST_INFO;
typedef struct {
	void *jobaction;
	void *podid;
	int32_t in_ptn;
	int32_t out_ptn;
	int32_t attr_count;
	void *attr_list;
	int32_t remove_inst_count;
	void *remove_inst_list;
	int32_t place_inst_count;
	void *place_inst_list;
} TS3F35_INFO;
typedef struct {
	int32_t rpmack;
	int32_t err_count;
	void *err_list;
} TS3F36_ERR_INFO;
typedef struct {
	void *ppid;
	void *name;
	int32_t state;
	void *ppbody;
} TPP_INFO;
typedef struct {
	int32_t count;
	void *ppid_list;
} TPPID_LIST;
typedef struct {
	void *ppid;
	uint32_t length;
} TPPINQ_INFO;
typedef struct {
	void *ppid;
	int32_t err_count;
	void *ackc7a_list;
	void *seqnum_list;
	void *errw7_list;
} TPP_PVS_LIST;
typedef struct {
	int32_t ccode_fmt;
	int32_t ccode_size;
	int32_t max_ccode_size;
	void *ccode;
	int32_t ppara_count;
	void *ppara_list;
} TFPP_CCODE;
typedef struct {
	int32_t ppara_fmt;
	int32_t ppara_size;
	int32_t max_ppara_size;
	void *ppara;
} TFPP_PPARA;
typedef struct {
	void *ppid;
	void *mdln;
	void *softrev;
	void *name;
	int32_t state;
	int32_t ccode_count;
	void *ccode_list;
} TFPP_INFO;
typedef struct {
	void *rcpparnm;
	int32_t par_fmt;
	int32_t par_size;
	void *rcpparval;
} TRCP_PARA;
typedef struct {
	void *attrid;
	int32_t fmt;
	int32_t size;
	void *val;
} TRCP_ATTR;
typedef struct {
	void *rcpspec;
	void *name;
	int32_t state;
	void *rcpbody;
	int32_t para_count;
	void *para_list;
} TRCP_INFO;
typedef struct {
	int32_t rmack;
	int32_t err_count;
	void *err_list;
} TRCP_ERR_INFO;
typedef struct {
	void *rmnsspec;
	int32_t rmnscmd;
} TRCP_ACT_INFO;
typedef struct {
	void *rmnsspec;
	void *rmnewns;
} TRCP_RENAME_INFO;
typedef struct {
	void *rcpspec;
	int32_t seccode;
} TRCP_RETRIEVE_INFO;
typedef struct {
	int32_t rmack;
	uint32_t rmspace;
	int32_t err_count;
	void *err_list;
} TRCP_S15F8_INFO;
typedef struct {
	int32_t rmack;
	int32_t rcpstat;
	void *rcpver;
	int32_t err_count;
	void *err_list;
} TRCP_S15F10_INFO;
typedef struct {
	void *rcpsecnm;
	int32_t attr_count;
	void *attr_list;
} RecipeSectionName;
typedef struct {
	int32_t rmack;
	int32_t q_count;
	int32_t r_count;
	void *rcpbody;
	void *m_secnm;
	int32_t s_count;
	void *secnm_list;
	int32_t err_count;
	void *err_list;
} TRCP_S15F18_INFO;
typedef struct {
	void *attrid;
	int32_t attr_index;
	void *attrdata;
} TOBJ_ATTR_INFO;
typedef struct {
	void *objid;
	void *objspec;
	void *objtype;
	int32_t attr_count;
	void *attr_list;
} TOBJ_INFO;
typedef struct {
	int32_t objack;
	int32_t err_count;
	void *err_list;
} TOBJ_ERR_INFO;
typedef struct {
	void *objspec;
	int32_t objack;
	int32_t attr_count;
	void *attr_list;
	int32_t err_count;
	void *err_list;
} TOBJ_S14_ERR_INFO;
typedef struct {
	void *objspec;
	void *objtype;
	int32_t obj_count;
	void *objid_list;
	int32_t attr_count;
	void *attrid_list;
} TATTR_INFO;
typedef struct {
	int32_t text_count;
	void *text_list;
} TCJ_TEXT_INFO;
typedef struct {
	void *name;
	int32_t fmt;
	int32_t asize;
	void *value;
} TCTRL_RULE;
typedef struct {
	int32_t status;
	int32_t fmt;
	int32_t asize;
	void *value;
} TOUT_RULE;
typedef struct {
	void *prjobid;
	int32_t ctrl_rule_count;
	void *ctrl_rule_list;
	int32_t out_rule_count;
	void *out_rule_list;
} TCTRL_SPEC;
typedef struct {
	void *src_carid;
	int32_t src_slot_count;
	void *src_slot_list;
	void *dst_carid;
	int32_t dst_slot_count;
	void *dst_slot_list;
} TMTRL_OUT_SPEC;
typedef struct {
	int32_t mtrl_status;
	void *carid;
	int32_t slot_count;
	void *slot_list;
} TMTRL_OUT_STAT;
typedef struct {
	int32_t ce_count;
	void *ceid_list;
} TPAUSE_EVENT;
typedef struct {
	int32_t void_count;
	void *void_list;
} TVOID_LIST;
typedef struct {
	void *ctljobid;
	int32_t cmd;
	int32_t cp_count;
	void *cpname;
	int32_t cpval_fmt;
	int32_t cpval_size;
	void *cpval;
} TCJ_CMD_INFO;
typedef struct {
	int32_t acka;
	void *err_info;
} TCJ_CMD_ERR_INFO;
typedef struct {
	void *prjobid;
	int32_t mf;
	int32_t cj_index;
	int32_t m_count;
	void *mid_list;
	int32_t car_count;
	void *car_list;
	int32_t prrecipemethod;
	void *rcp;
	int32_t prprocessstart;
	int32_t ceid_count;
	void *ceid_list;
} TPRJ_INFO;
typedef struct {
	int32_t prj_count;
	void *prj_list;
} TPRJ_LIST;
typedef struct {
	int32_t acka;
	int32_t prj_count;
	void *prj_list;
	int32_t err_count;
	void *err_list;
} TPRJ_ERR_INFO;
typedef struct {
	int32_t prj_count;
	void *prj_list;
} TPRJ_DEQ_INFO;
typedef struct {
	int32_t acka;
	int32_t prj_count;
	void *prj_list;
	int32_t err_count;
	void *err_list;
} TPRJ_DEQ_ERR_INFO;
typedef struct {
	void *prjobid;
	void *cmd;
	int32_t cp_count;
	void *cp_list;
} TPRJ_CMD_INFO;
typedef struct {
	void *prjobid;
	int32_t acka;
	int32_t err_count;
	void *err_list;
} TPRJ_CMD_ERR_INFO;
typedef struct {
	int32_t prj_count;
	void *prj_list;
	void *state_list;
} TPRJ_STATE_LIST;
typedef struct {
	void *spname;
	int32_t fmt;
	int32_t size;
	void *spval;
} TGSV_PARA;
typedef struct {
	void *sp_name;
	int32_t sp_index;
	void *sp_val;
} TRACT_PARA;
typedef struct {
	int32_t opid;
	void *objspec;
	void *action;
	int32_t action_index;
	int32_t sp_count;
	void *sp_list;
} TRACT_INFO;
typedef struct {
	int32_t svcack;
	uint32_t linkid;
	int32_t sp_count;
	void *sp_list;
	int32_t err_count;
	void *err_list;
} TRACT_ERR_INFO;
typedef struct {
	uint32_t opid;
	void *objspec;
	void *svcname;
	int32_t sp_count;
	void *sp_list;
} TS14F19_INFO;
typedef struct {
	int32_t svcack;
	uint32_t linkid;
	int32_t sp_count;
	void *sp_list;
	int32_t err_count;
	void *err_list;
} TS14F20_ERR_INFO;
typedef struct {
	uint32_t opid;
	uint32_t linkid;
	int32_t sp_count;
	void *sp_list;
	int32_t svcack;
	int32_t err_count;
	void *err_list;
} TS14F21_INFO;
typedef struct {
	int32_t tid;
	int32_t count;
	void *text_list;
} TTERMTEXT_INFO;
typedef struct {
	int32_t stream;
	int32_t function;
	void *func;
} TPRI_PRO_INFO;

#endif
