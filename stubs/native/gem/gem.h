/*
 * Stand-in for the native GEM engine dshgemlib64.dll (built as libdshgemlib64.so and
 * libDshGemLib64.so). The real engine is a SECS/GEM communications engine that this machine
 * cannot have. This one keeps the equipment's objects in memory, loads them from a plain text
 * definition file, and answers every send as a host (or equipment) that accepts, writing one
 * log line per call. No peer is connected: what the other side sends is read from files
 * (gem_recv.c).
 * Shared declarations of the stand-in's C files.
 */
#ifndef GEM_H
#define GEM_H

#include <stdint.h>
#include <stddef.h>
#include <pthread.h>
#include "gem_structs.h"

#define MAX_EQ 8
#define API __attribute__((visibility("default")))

/* SECS-II item format codes */
enum { F_L = 0, F_B = 8, F_BOOL = 9, F_A = 16, F_J = 17, F_I8 = 24, F_I1 = 25, F_I2 = 26, F_I4 = 28,
	F_F8 = 32, F_F4 = 36, F_U8 = 40, F_U1 = 41, F_U2 = 42, F_U4 = 44 };

typedef int (*cb_def_t)(int eqid, int end_status, uintptr_t upara);
typedef int (*cb_ptr_t)(int eqid, int end_status, void *info, uintptr_t upara);
typedef int (*cb_id_t)(int eqid, int end_status, uint32_t id, uintptr_t upara);
typedef int (*cb_rsp_t)(int eqid, DshMessage *msg);

/* variables: kind 'S' SV, 'D' DV, 'E' EC, 'V' other */
typedef struct {
	uint32_t id;
	char kind;
	char *name, *units;
	int fmt, asize, max_asize, min_asize;
	unsigned char *val, *nom, *min, *max;	/* val: asize items; the others one item or NULL */
	uint32_t *vids;				/* format L: the VIDs it holds (asize of them) */
	TLIMIT_INFO *limit;
} var_t;

typedef struct { uint32_t id; char *name; int enabled; int n; uint32_t *ids; } link_t;	/* CE, RP */
typedef struct { uint32_t id; char *name; int alcd; char *altx; uint32_t ce_on, ce_off; int enabled, set; } alarm_t;
typedef struct { char *id; int state; void *info; } named_t;	/* TR, CAR, PP, ...: info holds the id first */

typedef struct { int n, cap; void **p; } vec_t;

typedef struct {
	int active, comm, hsms;
	uint32_t rsv_ce[32], rsv_ec[32], rsv_sv[32], rsv_dv[32];
	int s1f13_send;
	int reg[256][256 / 8 + 1];
	uintptr_t poll_evt;
	vec_t vars, ces, rps, als;
	vec_t trs, cars, substs, pps, fpps, rcps, prjs, cjs;
	int spool[256][33];			/* per stream: count, then functions */
	uintptr_t limit_evt;
	int pending;
} eq_t;

extern eq_t g_eq[MAX_EQ];
extern int g_fmt[32];
extern pthread_mutex_t g_lock;

void lock(void);
void unlock(void);
eq_t *eq_get(int eqid);
const char *map_path(const char *win, char *out, size_t n);
void time_text(char *t);
void slog(int eqid, const char *fmt, ...) __attribute__((format(printf, 2, 3)));

/* gem_core.c: completion callbacks run in order on the stand-in's own thread */
void later_def(int eqid, cb_def_t cb, uintptr_t upara);
void later_id(int eqid, cb_id_t cb, uint32_t id, uintptr_t upara);
void later_ptr(int eqid, cb_ptr_t cb, void *info, uintptr_t upara);
void later_msg(int eqid, cb_rsp_t cb, DshMessage *m);

/* gem_def.c */
int unit_size(int fmt);
const char *fmt_name(int fmt);
int fmt_code(const char *name);
int parse_item(int fmt, const char *t, unsigned char *d);
char *sdup(const char *s);
char *val_text(int fmt, const void *p, int n, char *out, size_t outn);
int def_load(int eqid, const char *path, char *err, size_t errn);
void eq_clear(eq_t *e);
void vec_add(vec_t *v, void *x);
void vec_del(vec_t *v, int i);
var_t *var_find(eq_t *e, uint32_t id, char kind);
var_t *var_live(eq_t *e, var_t *v);
link_t *link_find(vec_t *v, uint32_t id);
alarm_t *al_find(eq_t *e, uint32_t id);
int named_find(vec_t *v, const char *id);
unsigned char *val_copy(const var_t *v, const unsigned char *src, int n);
int val_check(const var_t *v, const unsigned char *p, int n);
void var_free(var_t *v);
char *ce_text(eq_t *e, uint32_t ceid, char *out, size_t n);

/* gem_desc.c: descriptions of the shared structs */
typedef struct sd sd_t;
typedef struct { const char *name; char kind, ek; int off, cnt, fmt, size; const sd_t *sub; int one; } fd_t;
struct sd { const char *name; int size; const fd_t *f; int n; };
extern const sd_t
	d_DshMessage, d_SYSTEMTIME, d_TMSG_QUEUE_INFO, d_TDshList, d_TERR_INFO, d_TBACKUP_INFO,
	d_TBIN_DLIST, d_TTEXT_DLIST, d_TV_INFO, d_TEC_INFO, d_TSV_INFO, d_TV_VALUE, d_TV_VALUE_LIST,
	d_TEC_NAME, d_TEC_NAME_LIST, d_TSV_NAME_LIST, d_TLIMIT_INFO, d_TLIMIT_LIST, d_TLIMIT_ERR_INFO,
	d_TLIMIT_ERR_LIST, d_TLIMIT_ID_INFO, d_TLIMIT_RSP_INFO, d_TLIMIT_RSP_LIST, d_TVLIMIT_EVENT_INFO,
	d_TAL_INFO, d_TAL_S5F1_INFO, d_TAL_S5F6_LIST, d_TCE_INFO, d_TCE_LINK, d_TCE_LIST, d_TV_CONTENT,
	d_TRP_CONTENT, d_TCE_CONTENT, d_TRP_INFO, d_TRP_DEFINE, d_TRP_LIST, d_TTRACE_INFO, d_TTRACE_SV,
	d_TTRACE_DATA, d_TSTRE_INFO, d_TSPOOL_INFO, d_TSTRE_ERR_INFO, d_TSPOOL_ERR_INFO, d_TRCMD_PARA,
	d_TRCMD_INFO, d_TRCMD_HERR_INFO, d_TRCMD_ERR_INFO, d_TERCMD_PARA, d_TERCMD_INFO,
	d_TERCMD_HERR_INFO, d_TERCMD_ERR_INFO, d_TSLOT_INFO, d_TCAR_INFO, d_TCACT_CONTENT,
	d_TCACT_SLOT_INFO, d_TCACT_PARA, d_TCACT_INFO, d_TCACT_ERR_INFO, d_TACCESS_INFO,
	d_TACCESS_ERR_PORT, d_TACCESS_ERR_INFO, d_TPORT_PARA, d_TPORT_INFO, d_TPORTG_PARA, d_TPORTG_INFO,
	d_TPACT_CONTENTMAP, d_TPACT_SLOTMAP, d_TPACT_PARA, d_TPACT_INFO, d_TPOD_INFO, d_TSUBST_LOC_HIST,
	d_TSUBST_INFO, d_TRTC_INFO, d_TRTC_ATTR_INFO, d_TRTC_PLACE_INST_INFO, d_TRTC_REMOVE_INST_INFO,
	d_TS3F35_INFO, d_TS3F36_ERR_INFO, d_TPP_INFO, d_TPPID_LIST, d_TPPINQ_INFO, d_TPP_PVS_LIST,
	d_TFPP_CCODE, d_TFPP_PPARA, d_TFPP_INFO, d_TRCP_PARA, d_TRCP_ATTR, d_TRCP_INFO, d_TRCP_ERR_INFO,
	d_TRCP_ACT_INFO, d_TRCP_RENAME_INFO, d_TRCP_RETRIEVE_INFO, d_TRCP_S15F8_INFO, d_TRCP_S15F10_INFO,
	d_RecipeSectionName, d_TRCP_S15F18_INFO, d_TOBJ_ATTR_INFO, d_TOBJ_INFO, d_TOBJ_ERR_INFO,
	d_TOBJ_S14_ERR_INFO, d_TATTR_INFO, d_TCJ_TEXT_INFO, d_TCTRL_RULE, d_TOUT_RULE, d_TCTRL_SPEC,
	d_TMTRL_OUT_SPEC, d_TMTRL_OUT_STAT, d_TPAUSE_EVENT, d_TVOID_LIST, d_TCJ_CMD_INFO,
	d_TCJ_CMD_ERR_INFO, d_TPRJ_INFO, d_TPRJ_LIST, d_TPRJ_ERR_INFO, d_TPRJ_DEQ_INFO,
	d_TPRJ_DEQ_ERR_INFO, d_TPRJ_CMD_INFO, d_TPRJ_CMD_ERR_INFO, d_TPRJ_STATE_LIST, d_TGSV_PARA,
	d_TRACT_PARA, d_TRACT_INFO, d_TRACT_ERR_INFO, d_TS14F19_INFO, d_TS14F20_ERR_INFO, d_TS14F21_INFO,
	d_TTERMTEXT_INFO, d_TPRI_PRO_INFO, d_TSV_NAME;
int vbytes(int fmt, int size);
void sd_free(const sd_t *d, void *p);
void sd_copy(const sd_t *d, void *dst, const void *src);
size_t sd_text(const sd_t *d, const void *p, char *out, size_t n);
char *sd_str(const sd_t *d, const void *p, char *out, size_t n);

extern const sd_t d_vl_stat, d_vl_spec, d_vl_ctrl;
typedef struct { TV_VALUE v; uint32_t vid; } tv_value_x;

/* gem_build.c */
char *S(const char *s);
void *vdup(int fmt, int size, const void *p);
void pushp(void **arr, int32_t *n, void *x);
void pushi(void **arr, int32_t *n, int32_t x);
void *slots(int n, size_t size);
API void DshInitTLIMIT_INFO(TLIMIT_INFO *l, uint32_t vid, int fmt, int asize, int count);
API int DshPutTLIMIT_INFO(TLIMIT_INFO *l, int limit_id, const void *upper, const void *lower);
API int DshDsperToBin(const char *dsper);
API int DshGetCaActionIndex(const char *s);
API int DshGetCaAttrIdIndex(const char *s);
int name_index(const char **tab, int n, const char *s);
extern const char *cj_attrs[11];

/* gem_secs.c: SECS-II bodies */
typedef struct { unsigned char *buf; int len, cap; } sx_t;
int sx_put(sx_t *w, int fmt, const void *data, int count);
int sx_str(sx_t *w, const char *s);
int sx_u4(sx_t *w, uint32_t x);
int sx_id(sx_t *w, int kind, uint32_t x);
int sx_get(const unsigned char **p, const unsigned char *end, int *fmt, int *count, const unsigned char **data);
void sx_host(int fmt, const unsigned char *src, int n, unsigned char *dst);
char *sx_text(const unsigned char *buf, int len, char *out, size_t n);

/* gem_msg.c: message buffers that DshFreeMsg frees */
void *msg_buffer(size_t n);
API void DshFreeMsg(DshMessage *m);

/* gem_obj.c: named objects (TR CAR SUBST PP FPP RCP PRJ CJ) */
const char *obj_def(eq_t *e, char **t, int n);
void pp_body(eq_t *e, const char *ppid, char *out, size_t n);
void obj_clear(eq_t *e);

#endif
