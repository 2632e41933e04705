/*
 * Stand-in for the native GEM engine dshgemlib64.dll: the helpers with which the program builds
 * and frees the shared structs (DshInit*, DshAdd*, DshPut*, DshMake*_PARA, DshFree*). Arrays an
 * Init is given a size for are filled by index (Put with an order, or the next empty slot);
 * the others grow with each Add. See gem.h.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include "gem.h"

#define NEW(T) ((T *)calloc(1, sizeof(T)))

char *S(const char *s) { return s ? strdup(s) : NULL; }

void *vdup(int fmt, int size, const void *p)
{
	int n = vbytes(fmt, size);
	void *d;
	if (!p || (n == 0 && fmt != F_A && fmt != F_J)) return NULL;
	d = calloc((size_t)n + 1, 1);
	memcpy(d, p, (fmt == F_A || fmt == F_J) ? (size_t)size : (size_t)n);
	return d;
}

void pushp(void **arr, int32_t *n, void *x)
{
	void **a = realloc(*arr, sizeof(void *) * (*n + 1));
	a[(*n)++] = x;
	*arr = a;
}

void pushi(void **arr, int32_t *n, int32_t x)
{
	int32_t *a = realloc(*arr, 4 * (*n + 1));
	a[(*n)++] = x;
	*arr = a;
}

void *slots(int n, size_t size) { return calloc(n > 0 ? (size_t)n : 1, size); }

static void *deep(const sd_t *d, const void *src)
{
	void *p = malloc(d->size);
	sd_copy(d, p, src);
	return p;
}

/* the first empty slot of a T*[n] */
static int free_slot(void **a, int n)
{
	int i;
	for (i = 0; a && i < n; i++)
		if (!a[i]) return i;
	return -1;
}

#define FREE(T) API int DshFree##T(T *p) { sd_free(&d_##T, p); return 0; }
FREE(TACCESS_ERR_INFO) FREE(TACCESS_INFO) FREE(TAL_S5F1_INFO) FREE(TAL_S5F6_LIST) FREE(TBACKUP_INFO)
FREE(TCACT_ERR_INFO) FREE(TCACT_INFO) FREE(TCAR_INFO) FREE(TCE_CONTENT) FREE(TCE_INFO) FREE(TCE_LIST)
FREE(TCJ_CMD_ERR_INFO) FREE(TCJ_CMD_INFO) FREE(TCJ_TEXT_INFO) FREE(TCTRL_SPEC) FREE(TEC_NAME_LIST)
FREE(TERCMD_HERR_INFO) FREE(TERCMD_INFO) FREE(TFPP_INFO) FREE(TLIMIT_ERR_LIST) FREE(TLIMIT_INFO)
FREE(TLIMIT_LIST) FREE(TLIMIT_RSP_LIST) FREE(TMTRL_OUT_SPEC) FREE(TMTRL_OUT_STAT) FREE(TOBJ_ERR_INFO)
FREE(TOBJ_INFO) FREE(TOBJ_S14_ERR_INFO) FREE(TPAUSE_EVENT) FREE(TPORTG_INFO) FREE(TPORT_INFO)
FREE(TPPID_LIST) FREE(TPP_INFO) FREE(TPP_PVS_LIST) FREE(TPRJ_CMD_ERR_INFO) FREE(TPRJ_DEQ_INFO)
FREE(TPRJ_ERR_INFO) FREE(TPRJ_INFO) FREE(TPRJ_LIST) FREE(TPRJ_STATE_LIST) FREE(TRCMD_HERR_INFO)
FREE(TRCMD_INFO) FREE(TRCP_ACT_INFO) FREE(TRCP_ERR_INFO) FREE(TRCP_INFO) FREE(TRCP_RENAME_INFO)
FREE(TRCP_RETRIEVE_INFO) FREE(TRCP_S15F10_INFO) FREE(TRCP_S15F18_INFO) FREE(TRCP_S15F8_INFO)
FREE(TRP_CONTENT) FREE(TRP_INFO) FREE(TRP_LIST) FREE(TSLOT_INFO) FREE(TSPOOL_ERR_INFO) FREE(TSPOOL_INFO)
FREE(TSTRE_ERR_INFO) FREE(TSTRE_INFO) FREE(TTERMTEXT_INFO) FREE(TTRACE_DATA) FREE(TTRACE_INFO)
FREE(TVLIMIT_EVENT_INFO) FREE(TV_INFO) FREE(TV_VALUE_LIST) FREE(TSUBST_INFO) FREE(TSUBST_LOC_HIST)
FREE(TPPINQ_INFO) FREE(TSV_NAME_LIST) FREE(TRCP_PARA) FREE(TPRJ_CMD_INFO) FREE(TPACT_INFO) FREE(TRACT_INFO) FREE(TS14F19_INFO)

API void DshFreePpInqInfo(TPPINQ_INFO *p) { sd_free(&d_TPPINQ_INFO, p); }
API void DshFreeMtrlOutByStatus(TVOID_LIST *p) { sd_free(&d_vl_stat, p); }
API void DshFreeMtrlOutSpec(TVOID_LIST *p) { sd_free(&d_vl_spec, p); }
API void DshFreeProcessingCtrlSpec(TVOID_LIST *p) { sd_free(&d_vl_ctrl, p); }
/* lists the engine allocated itself (GemGet*List) */
API void DshFreeTBIN_DLIST(TBIN_DLIST *p) { sd_free(&d_TBIN_DLIST, p); free(p); }
API void DshFreeTTEXT_DLIST(TTEXT_DLIST *p) { sd_free(&d_TTEXT_DLIST, p); free(p); }

/* ---- values ---- */
API void DshInitTV_VALUE_LIST(TV_VALUE_LIST *l, int count) { (void)count; l->count = 0; l->vv_list = NULL; }

/* the VID rides behind the TV_VALUE, for the log of S2F15 */
API int DshAddTV_VALUE_LIST(TV_VALUE_LIST *l, uint32_t vid, int fmt, int asize, const void *value)
{
	tv_value_x *v = calloc(1, sizeof *v);
	v->v.format = fmt;
	v->v.asize = asize;
	v->v.value = vdup(fmt, asize, value);
	v->vid = vid;
	pushp(&l->vv_list, &l->count, v);
	return 0;
}

/* ---- events, reports ---- */
API void DshInitTCE_LIST(TCE_LIST *l, int count) { l->count = count > 0 ? count : 0; l->ce_list = slots(count, sizeof(void *)); }

API int DshInitTCE_LINK(TCE_LIST *l, int order, uint32_t ceid, int rp_count)
{
	TCE_LINK *k;
	(void)rp_count;
	if (order < 0 || order >= l->count) return -1;
	k = NEW(TCE_LINK);
	k->ceid = ceid;
	((void **)l->ce_list)[order] = k;
	return 0;
}

API int DshAddTCE_LINK(TCE_LIST *l, int order, uint32_t rpid)
{
	TCE_LINK *k;
	if (order < 0 || order >= l->count || !(k = ((void **)l->ce_list)[order])) return -1;
	pushi(&k->rpid_list, &k->count, (int32_t)rpid);
	return 0;
}

API void DshInitTRP_LIST(TRP_LIST *l, int count) { l->count = count > 0 ? count : 0; l->rp_list = slots(count, sizeof(void *)); }

API int DshInitTRP_LINK(TRP_LIST *l, int order, uint32_t rpid, int v_count)
{
	TRP_DEFINE *k;
	(void)v_count;
	if (order < 0 || order >= l->count) return -1;
	k = NEW(TRP_DEFINE);
	k->rpid = rpid;
	((void **)l->rp_list)[order] = k;
	return 0;
}

API int DshAddTRP_LINK(TRP_LIST *l, int order, uint32_t vid)
{
	TRP_DEFINE *k;
	if (order < 0 || order >= l->count || !(k = ((void **)l->rp_list)[order])) return -1;
	pushi(&k->vid_list, &k->count, (int32_t)vid);
	return 0;
}

/* ---- trace, spool, limits ---- */
API int DshDsperToBin(const char *dsper)
{
	int h = 0, m = 0, s = 0, c = 0, n = dsper ? (int)strlen(dsper) : 0;
	if (n != 6 && n != 8) return -1;
	sscanf(dsper, "%2d%2d%2d%2d", &h, &m, &s, &c);
	return ((h * 60 + m) * 60 + s) * 1000 + c * 10;
}

API int DshInitTTRACE_INFO(TTRACE_INFO *t, const char *trid, const char *dsper, int totsmp, int repgsz, int svid_count)
{
	memset(t, 0, sizeof *t);
	t->trid = S(trid);
	t->dsper = S(dsper);
	t->dsper_time = DshDsperToBin(dsper);
	t->totsmp = totsmp;
	t->repgsz = repgsz;
	t->svid_count = svid_count > 0 ? svid_count : 0;
	t->svid_list = slots(svid_count, 4);
	return 0;
}

API int DshPutTTRACE_INFO(TTRACE_INFO *t, int order, uint32_t svid)
{
	if (order < 0 || order >= t->svid_count) return -1;
	((uint32_t *)t->svid_list)[order] = svid;
	return 0;
}

API void DshInitTSPOOL_INFO(TSPOOL_INFO *p, int s_count) { (void)s_count; p->s_count = 0; p->stre_list = NULL; }
API void DshInitTSTRE_INFO(TSTRE_INFO *p, int stream, int f_count) { (void)f_count; p->stream = stream; p->f_count = 0; p->func_list = NULL; }
API int DshPutTSTRE_INFO(TSTRE_INFO *p, int f) { pushi(&p->func_list, &p->f_count, f); return 0; }
API int DshPutTSPOOL_INFO(TSPOOL_INFO *p, const TSTRE_INFO *s) { pushp(&p->stre_list, &p->s_count, deep(&d_TSTRE_INFO, s)); return 0; }
API void DshInitTSPOOL_ERR_INFO(TSPOOL_ERR_INFO *p, int rsack, int n) { (void)n; p->rsack = rsack; p->err_count = 0; p->stre_list = NULL; }
API void DshInitTSTRE_ERR_INFO(TSTRE_ERR_INFO *p, int strack, int stream, int n) { (void)n; p->stream = stream; p->strack = strack; p->f_count = 0; p->func_list = NULL; }
API int DshPutTSTRE_ERR_INFO(TSTRE_ERR_INFO *p, int f, int err) { (void)err; pushi(&p->func_list, &p->f_count, f); return 0; }
API int DshPutTSPOOL_ERR_INFO(TSPOOL_ERR_INFO *p, const TSTRE_ERR_INFO *s) { pushp(&p->stre_list, &p->err_count, deep(&d_TSTRE_ERR_INFO, s)); return 0; }

API void DshInitTLIMIT_INFO(TLIMIT_INFO *l, uint32_t vid, int fmt, int asize, int count)
{
	(void)count;
	memset(l, 0, sizeof *l);
	l->vid = vid;
	l->format = fmt;
	l->asize = asize;
}

API int DshPutTLIMIT_INFO(TLIMIT_INFO *l, int limit_id, const void *upper, const void *lower)
{
	int32_t n = l->count;
	pushi(&l->limit_id, &n, limit_id);
	n = l->count;
	pushp(&l->upperdb, &n, vdup(l->format, l->asize, upper));
	pushp(&l->lowerdb, &l->count, vdup(l->format, l->asize, lower));
	return 0;
}

API void DshInitTLIMIT_LIST(TLIMIT_LIST *l, int count) { (void)count; l->count = 0; l->limit_list = NULL; }
API int DshAddTLIMIT_LIST(TLIMIT_LIST *l, const TLIMIT_INFO *i) { pushp(&l->limit_list, &l->count, deep(&d_TLIMIT_INFO, i)); return 0; }
API void DshInitTLIMIT_ERR_LIST(TLIMIT_ERR_LIST *l, int vlaack, int n) { (void)n; l->vlaack = vlaack; l->err_count = 0; l->limit_list = NULL; }
API void DshInitTLIMIT_ERR_INFO(TLIMIT_ERR_INFO *p, uint32_t vid, int lvack, int n) { (void)n; memset(p, 0, sizeof *p); p->vid = vid; p->lvack = lvack; }

API int DshPutTLIMIT_ERR_ID(TLIMIT_ERR_INFO *p, int limit_id, int limitack)
{
	int32_t n = p->lmt_count;
	pushi(&p->limit_id, &n, limit_id);
	pushi(&p->limitack, &p->lmt_count, limitack);
	return 0;
}

API int DshPutTLIMIT_ERR_LIST(TLIMIT_ERR_LIST *l, const TLIMIT_ERR_INFO *e) { pushp(&l->limit_list, &l->err_count, deep(&d_TLIMIT_ERR_INFO, e)); return 0; }

/* ---- remote commands ---- */
API void DshInitTRCMD_INFO(TRCMD_INFO *r, const char *rcmd, int n) { (void)n; r->rcmd = S(rcmd); r->cp_count = 0; r->list = NULL; }

static void *para(int fmt, int size, const void *val, const char *name)
{
	TRCMD_PARA *p = NEW(TRCMD_PARA);
	p->cpname = S(name);
	p->cpval_fmt = fmt;
	p->cpval_size = size;
	p->cpval = fmt == F_L ? slots(size, sizeof(void *)) : vdup(fmt, size, val);
	return p;
}

API int DshAddTRCMD_INFO(TRCMD_INFO *r, const char *name, int fmt, int size, const void *val)
{
	pushp(&r->list, &r->cp_count, para(fmt, size, val, name));
	return 0;
}

/* a value into the list parameter at order */
API int DshAddTRCMD_PARA(TRCMD_INFO *r, int order, int fmt, int size, const void *val)
{
	TRCMD_PARA *p;
	int i;
	if (order < 0 || order >= r->cp_count) return -1;
	p = ((void **)r->list)[order];
	if (p->cpval_fmt != F_L || (i = free_slot(p->cpval, p->cpval_size)) < 0) return -1;
	((void **)p->cpval)[i] = para(fmt, size, val, NULL);
	return 0;
}

API void DshInitTRCMD_HERR_INFO(TRCMD_HERR_INFO *e, int hcack, int n)
{
	e->hcack = hcack;
	e->err_count = n > 0 ? n : 0;
	e->cpname_list = slots(n, sizeof(void *));
	e->cpack_list = slots(n, 4);
}

API int DshPutTRCMD_HERR_PARA(TRCMD_HERR_INFO *e, int order, const char *cpname, int cpack)
{
	if (order < 0 || order >= e->err_count) return -1;
	((char **)e->cpname_list)[order] = S(cpname);
	((int32_t *)e->cpack_list)[order] = cpack;
	return 0;
}

API void DshInitTERCMD_INFO(TERCMD_INFO *r, const char *objspec, const char *rcmd, int n)
{
	(void)n;
	r->objspec = S(objspec);
	r->rcmd = S(rcmd);
	r->cp_count = 0;
	r->cp_list = NULL;
}

/* TERCMD_PARA and TRCMD_PARA have the same layout */
API int DshAddTERCMD_INFO_PARA(TERCMD_INFO *r, const char *name, int fmt, int size, const void *val)
{
	pushp(&r->cp_list, &r->cp_count, para(fmt, size, val, name));
	return 0;
}

static int sub_para(TERCMD_INFO *r, int pindex, int vindex, const char *name, int fmt, int size, const void *val)
{
	TERCMD_PARA *p;
	if (pindex < 0 || pindex >= r->cp_count) return -1;
	p = ((void **)r->cp_list)[pindex];
	if (p->cp_fmt != F_L || vindex < 0 || vindex >= p->cp_size) return -1;
	((void **)p->cp_val)[vindex] = para(fmt, size, val, name);
	return 0;
}

/* a named value into the last (list) parameter */
API int DshAddTERCMD_PARA_EXT(TERCMD_INFO *r, const char *name, int pindex, int fmt, int size, const void *val)
{
	return sub_para(r, r->cp_count - 1, pindex, name, fmt, size, val);
}

API int DshAddTERCMD_PARA_VAL(TERCMD_INFO *r, int pindex, int vindex, int fmt, int size, const void *val)
{
	return sub_para(r, pindex, vindex, NULL, fmt, size, val);
}

API int DshInitTERCMD_HERR_INFO(TERCMD_HERR_INFO *e, int hcack, int n)
{
	e->hcack = hcack;
	e->err_count = n > 0 ? n : 0;
	e->cpname_list = slots(n, sizeof(void *));
	e->cepack_list = slots(n, 4);
	return 0;
}

API int DshPutTERCMD_HERR_PARA(TERCMD_HERR_INFO *e, int order, const char *cpname, int cepack)
{
	if (order < 0 || order >= e->err_count) return -1;
	((char **)e->cpname_list)[order] = S(cpname);
	((int32_t *)e->cepack_list)[order] = cepack;
	return 0;
}

/* ---- carriers, ports ---- */
static const char *ca_actions[] = { "Bind", "CancelBind", "CancelCarrier", "CancelCarrierAtPort",
	"CancelCarrierNotification", "CancelCarrierOut", "CarrierIn", "CarrierNotification", "CarrierOut",
	"CarrierReCreate", "CarrierRelease", "ProceedWithCarrier" };
static const char *ca_attrs[] = { "ObjType", "ObjID", "Capacity", "CarrierAccessingStatus", "CarrierIDStatus",
	"ContentMap", "LocationID", "SlotMap", "SlotMapStatus", "SubstrateCount", "Usage" };

int name_index(const char **tab, int n, const char *s)
{
	int i;
	for (i = 0; s && i < n; i++)
		if (!strcasecmp(tab[i], s)) return i;
	return -1;
}

API int DshGetCaActionIndex(const char *s) { return name_index(ca_actions, 12, s); }
API const char *DshGetCaActionName(int i) { return i >= 0 && i < 12 ? ca_actions[i] : NULL; }
API int DshGetCaAttrIdIndex(const char *s) { return name_index(ca_attrs, 11, s); }
API const char *DshGetCaAttrName(int i) { return i >= 0 && i < 11 ? ca_attrs[i] : NULL; }

API void DshInitTCACT_INFO(TCACT_INFO *c, int action_x, const char *carid, int ptn, int n)
{
	(void)n;
	memset(c, 0, sizeof *c);
	c->carspec = S(carid);
	c->ptn = ptn;
	c->caction = S(DshGetCaActionName(action_x));
	c->action_index = action_x;
}

/* attrdata is a text (ObjType, ObjID, LocationID, Usage), a number, or for ContentMap and
   SlotMap the number of entries that DshPutTCACT_CONTENT / _SLOT_INFO fill */
API void DshMakeTCACT_PARA(TCACT_PARA *p, int attr_x, uintptr_t attrdata)
{
	p->attr_index = attr_x;
	if (attr_x == 0 || attr_x == 1 || attr_x == 6 || attr_x == 10)
		p->cattrdata = S((const char *)attrdata);
	else if (attr_x == 5) {
		TCACT_CONTENT *c = NEW(TCACT_CONTENT);
		c->count = (int)attrdata;
		c->lotid = slots(c->count, sizeof(void *));
		c->substid = slots(c->count, sizeof(void *));
		p->cattrdata = c;
	} else if (attr_x == 7) {
		TCACT_SLOT_INFO *s = NEW(TCACT_SLOT_INFO);
		s->count = (int)attrdata;
		s->slot_list = slots(s->count, 4);
		p->cattrdata = s;
	} else
		p->cattrdata = (void *)attrdata;
}

API int DshPutTCACT_CONTENT(TCACT_PARA *p, int order, const char *lotid, const char *substid)
{
	TCACT_CONTENT *c = p->cattrdata;
	if (p->attr_index != 5 || !c || order < 0 || order >= c->count) return -1;
	((char **)c->lotid)[order] = S(lotid);
	((char **)c->substid)[order] = S(substid);
	return 0;
}

API int DshPutTCACT_SLOT_INFO(TCACT_PARA *p, int order, int mapdata)
{
	TCACT_SLOT_INFO *s = p->cattrdata;
	if (p->attr_index != 7 || !s || order < 0 || order >= s->count) return -1;
	((int32_t *)s->slot_list)[order] = mapdata;
	return 0;
}

/* takes over what the parameter holds (the caller reuses it for the next one) */
API int DshAddTCACT_INFO(TCACT_INFO *c, const TCACT_PARA *p)
{
	TCACT_PARA *x = NEW(TCACT_PARA);
	*x = *p;
	pushp(&c->cp_list, &c->cp_count, x);
	return 0;
}

API void DshInitTCACT_ERR_INFO(TCACT_ERR_INFO *e, int caack, int n)
{
	e->caack = caack;
	e->err_count = n > 0 ? n : 0;
	e->err_list = slots(n, sizeof(void *));
}

API void DshPutTCACT_ERR_INFO(TCACT_ERR_INFO *e, int order, int errcode, const char *errtext)
{
	TERR_INFO *t;
	if (order < 0 || order >= e->err_count) return;
	t = NEW(TERR_INFO);
	t->errcode = errcode;
	t->errtext = S(errtext);
	((void **)e->err_list)[order] = t;
}

API void DshInitCarInfo(TCAR_INFO *c, const char *carid, const char *usage, int map_status, int id_status, int acc_status, const char *location, int slot_count)
{
	(void)slot_count;
	memset(c, 0, sizeof *c);
	c->carid = S(carid);
	c->usage = S(usage);
	c->map_status = map_status;
	c->id_status = id_status;
	c->acc_status = acc_status;
	c->location = S(location);
}

API void DshInitCarSlotInfo(TSLOT_INFO *s, int slotid, const char *mid, const char *substid, const char *substloc)
{
	s->slotid = slotid;
	s->mid = S(mid);
	s->substid = S(substid);
	s->substloc = S(substloc);
}

API int DshPutCarSlotInfo(TCAR_INFO *c, const TSLOT_INFO *s) { pushp(&c->slot_list, &c->slot_count, deep(&d_TSLOT_INFO, s)); return 0; }

API void DshInitTACCESS_INFO(TACCESS_INFO *a, int mode, int n) { (void)n; a->accessmode = mode; a->port_count = 0; a->port_list = NULL; }
API int DshAddTACCESS_INFO(TACCESS_INFO *a, int ptn) { pushi(&a->port_list, &a->port_count, ptn); return 0; }
API int DshInitTACCESS_ERR_INFO_Ext(TACCESS_ERR_INFO *e, int caack, int n) { (void)n; e->caack = caack; e->err_count = 0; e->err_list = NULL; return 0; }

API int DshPutTACCESS_ERR_INFO_Ext(TACCESS_ERR_INFO *e, int port, int errcode, const char *errtext)
{
	TACCESS_ERR_PORT *p = NEW(TACCESS_ERR_PORT);
	p->port = port;
	p->errcode = errcode;
	p->errtext = S(errtext);
	pushp(&e->err_list, &e->err_count, p);
	return 0;
}

API void DshInitTPORT_INFO(TPORT_INFO *p, const char *action, int ptn, int n) { (void)n; p->portaction = S(action); p->ptn = ptn; p->pn_count = 0; p->pn_list = NULL; }
API void DshInitTPORTG_INFO(TPORTG_INFO *p, const char *action, const char *group, int n) { (void)n; p->portgrpaction = S(action); p->portgrpname = S(group); p->pn_count = 0; p->pn_list = NULL; }

/* TPORT_PARA, TPORTG_PARA and TRCMD_PARA have the same layout */
API int DshAddTPORT_INFO(TPORT_INFO *p, const char *name, int fmt, int size, const void *val) { pushp(&p->pn_list, &p->pn_count, para(fmt, size, val, name)); return 0; }
API int DshAddTPORTG_INFO(TPORTG_INFO *p, const char *name, int fmt, int size, const void *val) { pushp(&p->pn_list, &p->pn_count, para(fmt, size, val, name)); return 0; }

/* ---- programs, recipes ---- */
API void DshInitPpInfoExt(TPP_INFO *p, const char *ppid, const char *ppbody) { memset(p, 0, sizeof *p); p->ppid = S(ppid); p->ppbody = S(ppbody); }

API void DshInitTPP_PVS_LIST(TPP_PVS_LIST *l, const char *ppid, int n) { (void)n; memset(l, 0, sizeof *l); l->ppid = S(ppid); }

API int DshAddTPP_PVS_LIST(TPP_PVS_LIST *l, int ackc7a, int seqnum, const char *errw7)
{
	int32_t n = l->err_count;
	pushi(&l->ackc7a_list, &n, ackc7a);
	n = l->err_count;
	pushi(&l->seqnum_list, &n, seqnum);
	pushp(&l->errw7_list, &l->err_count, S(errw7));
	return 0;
}

API void DshInitFppInfo(TFPP_INFO *f, const char *ppid, const char *mdln, const char *softrev, int n)
{
	(void)n;
	memset(f, 0, sizeof *f);
	f->ppid = S(ppid);
	f->mdln = S(mdln);
	f->softrev = S(softrev);
}

API int DshPutFppCCode(TFPP_INFO *f, int fmt, int size, int max_size, const void *ccode, int ppara_count)
{
	TFPP_CCODE *c = NEW(TFPP_CCODE);
	(void)ppara_count;
	c->ccode_fmt = fmt;
	c->ccode_size = size;
	c->max_ccode_size = max_size;
	c->ccode = vdup(fmt, size, ccode);
	pushp(&f->ccode_list, &f->ccode_count, c);
	return 0;
}

API int DshPutFppPParaInfo(TFPP_INFO *f, int index, int fmt, int size, int max_size, const void *ppara)
{
	TFPP_CCODE *c;
	TFPP_PPARA *p;
	if (index < 0 || index >= f->ccode_count) return -1;
	c = ((void **)f->ccode_list)[index];
	p = NEW(TFPP_PPARA);
	p->ppara_fmt = fmt;
	p->ppara_size = size;
	p->max_ppara_size = max_size;
	p->ppara = vdup(fmt, size, ppara);
	pushp(&c->ppara_list, &c->ppara_count, p);
	return 0;
}

API void DshInitRcpInfo(TRCP_INFO *r, const char *rcpspec, const char *rcpbody, int n)
{
	(void)n;
	memset(r, 0, sizeof *r);
	r->rcpspec = S(rcpspec);
	r->rcpbody = S(rcpbody);
}

API int DshPutRcpPara(TRCP_INFO *r, const char *name, int fmt, int size, const void *val) { pushp(&r->para_list, &r->para_count, para(fmt, size, val, name)); return 0; }

static int put_err(void **list, int32_t *count, int errcode, const char *errtext)
{
	TERR_INFO *t = NEW(TERR_INFO);
	t->errcode = errcode;
	t->errtext = S(errtext);
	pushp(list, count, t);
	return 0;
}

API void DshInitTRCP_ERR_INFO(TRCP_ERR_INFO *e, int rmack, int n) { (void)n; e->rmack = rmack; e->err_count = 0; e->err_list = NULL; }
API int DshPutTRCP_ERR_INFO(TRCP_ERR_INFO *e, int code, const char *text) { return put_err(&e->err_list, &e->err_count, code, text); }

API int DshInitTRCP_S15F18_INFO(TRCP_S15F18_INFO *r, int q_count, int r_count, const char *rcpbody, int s_count, int rmack, int n)
{
	(void)s_count; (void)n;
	memset(r, 0, sizeof *r);
	r->q_count = q_count;
	r->r_count = r_count;
	r->rcpbody = S(rcpbody);
	r->rmack = rmack;
	return 0;
}

static RecipeSectionName *secnm(const char *name)
{
	RecipeSectionName *s = NEW(RecipeSectionName);
	s->rcpsecnm = S(name);
	return s;
}

API int DshPutTRCP_S15F18_M_SECNM_INFO(TRCP_S15F18_INFO *r, const char *name, int n) { (void)n; sd_free(&d_RecipeSectionName, r->m_secnm); free(r->m_secnm); r->m_secnm = secnm(name); return 0; }
API int DshPutTRCP_S15F18_SECNM_INFO(TRCP_S15F18_INFO *r, const char *name, int n) { (void)n; pushp(&r->secnm_list, &r->s_count, secnm(name)); return 0; }
API int DshPutTRCP_S15F18_ERR(TRCP_S15F18_INFO *r, int code, const char *text) { return put_err(&r->err_list, &r->err_count, code, text); }

API int DshPutTRCP_M_SECNM_ATTR(TRCP_S15F18_INFO *r, const char *attrid, int fmt, int size, const void *val)
{
	RecipeSectionName *s = r->m_secnm;
	if (!s) return -1;
	pushp(&s->attr_list, &s->attr_count, para(fmt, size, val, attrid));
	return 0;
}

API int DshPutTRCP_SECNM_ATTR(TRCP_S15F18_INFO *r, int order, const char *attrid, int fmt, int size, const void *val)
{
	RecipeSectionName *s;
	if (order < 0 || order >= r->s_count) return -1;
	s = ((void **)r->secnm_list)[order];
	pushp(&s->attr_list, &s->attr_count, para(fmt, size, val, attrid));
	return 0;
}

/* ---- objects, jobs ---- */
API void DshInitTOBJ_ERR_INFO(TOBJ_ERR_INFO *e, int objack, int n) { (void)n; e->objack = objack; e->err_count = 0; e->err_list = NULL; }
API int DshPutTOBJ_ERR_INFO(TOBJ_ERR_INFO *e, int code, const char *text) { return put_err(&e->err_list, &e->err_count, code, text); }

API void DshInitCjInfo(TOBJ_INFO *o, const char *objid, const char *objspec, const char *objtype, int n)
{
	(void)n;
	memset(o, 0, sizeof *o);
	o->objid = S(objid);
	o->objspec = S(objspec);
	o->objtype = S(objtype);
}

const char *cj_attrs[11] = { "ObjID", "CarrierInputSpec", "CurrentPRJob", "DataCollectionPlan",
	"MtrlOutByStatus", "MtrlOutSpec", "PauseEvent", "ProcessingCtrlSpec", "ProcessingOrderMgmt",
	"PRJobStatusList", "StartMethod" };

/* attr_info is a text (0, 3), a number (8, 10 and others) or one of the structs below */
API int DshPutCjAttrInfo(TOBJ_INFO *o, int index, uintptr_t data)
{
	static const sd_t *types[] = { NULL, &d_TCJ_TEXT_INFO, &d_TCJ_TEXT_INFO, NULL, &d_vl_stat, &d_vl_spec,
		&d_TPAUSE_EVENT, &d_vl_ctrl, NULL, &d_TPRJ_STATE_LIST };
	TOBJ_ATTR_INFO *a = NEW(TOBJ_ATTR_INFO);
	a->attr_index = index;
	a->attrid = S(index >= 0 && index < 11 ? cj_attrs[index] : "");
	if (index == 0 || index == 3)
		a->attrdata = S((const char *)data);
	else if (index > 0 && index < 10 && types[index])
		a->attrdata = deep(types[index], (const void *)data);
	else
		a->attrdata = (void *)data;
	pushp(&o->attr_list, &o->attr_count, a);
	return 0;
}

API void DshInitCjTextInfo(TCJ_TEXT_INFO *t, int n) { (void)n; t->text_count = 0; t->text_list = NULL; }
API int DshPutCjTextInfo(TCJ_TEXT_INFO *t, const char *text) { pushp(&t->text_list, &t->text_count, S(text)); return 0; }
API void DshInitCjVoidList(TVOID_LIST *l, int n) { (void)n; l->void_count = 0; l->void_list = NULL; }
API int DshPutCjVoidList_TMTRL_OUT_STAT(TVOID_LIST *l, const TMTRL_OUT_STAT *s) { pushp(&l->void_list, &l->void_count, deep(&d_TMTRL_OUT_STAT, s)); return 0; }
API int DshPutCjVoidList_TMTRL_OUT_SPEC(TVOID_LIST *l, const TMTRL_OUT_SPEC *s) { pushp(&l->void_list, &l->void_count, deep(&d_TMTRL_OUT_SPEC, s)); return 0; }
API int DshPutCjVoidList_TCTRL_SPEC(TVOID_LIST *l, const TCTRL_SPEC *s) { pushp(&l->void_list, &l->void_count, deep(&d_TCTRL_SPEC, s)); return 0; }

API void DshInitCjMtrlOutByStatus(TMTRL_OUT_STAT *s, int status, const char *carid, int n) { (void)n; memset(s, 0, sizeof *s); s->mtrl_status = status; s->carid = S(carid); }
API int DshPutCjMtrlOutByStatus(TMTRL_OUT_STAT *s, int slotid) { pushi(&s->slot_list, &s->slot_count, slotid); return 0; }

API void DshInitCjMtrlOutSpec(TMTRL_OUT_SPEC *s, const char *src, int ns, const char *dst, int nd)
{
	(void)ns; (void)nd;
	memset(s, 0, sizeof *s);
	s->src_carid = S(src);
	s->dst_carid = S(dst);
}

API int DshPutCjMtrlOutSpecSrc(TMTRL_OUT_SPEC *s, int slotid) { pushi(&s->src_slot_list, &s->src_slot_count, slotid); return 0; }
API int DshPutCjMtrlOutSpecDst(TMTRL_OUT_SPEC *s, int slotid) { pushi(&s->dst_slot_list, &s->dst_slot_count, slotid); return 0; }
API void DshInitCjPauseEvent(TPAUSE_EVENT *p, int n) { (void)n; p->ce_count = 0; p->ceid_list = NULL; }
API int DshPutCjPauseEvent(TPAUSE_EVENT *p, int ceid) { pushi(&p->ceid_list, &p->ce_count, ceid); return 0; }
API void DshInitCjProcessCtrlSpec(TCTRL_SPEC *c, const char *prjobid, int nc, int no) { (void)nc; (void)no; memset(c, 0, sizeof *c); c->prjobid = S(prjobid); }

API int DshPutCjCtrlRuleInfo(TCTRL_SPEC *c, const char *name, int fmt, int size, const void *val)
{
	TCTRL_RULE *r = NEW(TCTRL_RULE);
	r->name = S(name);
	r->fmt = fmt;
	r->asize = size;
	r->value = vdup(fmt, size, val);
	pushp(&c->ctrl_rule_list, &c->ctrl_rule_count, r);
	return 0;
}

API int DshPutCjOutRuleInfo(TCTRL_SPEC *c, int status, int fmt, int size, const void *val)
{
	TOUT_RULE *r = NEW(TOUT_RULE);
	r->status = status;
	r->fmt = fmt;
	r->asize = size;
	r->value = vdup(fmt, size, val);
	pushp(&c->out_rule_list, &c->out_rule_count, r);
	return 0;
}

API void DshInitCjPRJobStatusList(TPRJ_STATE_LIST *l, int n) { (void)n; memset(l, 0, sizeof *l); }

API int DshPutCjPRJobStatus(TPRJ_STATE_LIST *l, const char *prjid, int state)
{
	int32_t n = l->prj_count;
	pushi(&l->state_list, &n, state);
	pushp(&l->prj_list, &l->prj_count, S(prjid));
	return 0;
}

API void DshInitTCJ_CMD_INFO(TCJ_CMD_INFO *c, const char *cjid, int cmd) { memset(c, 0, sizeof *c); c->ctljobid = S(cjid); c->cmd = cmd; }

API int DshAddTCJ_CMD_INFO(TCJ_CMD_INFO *c, const char *cpname, int fmt, int size, const void *val)
{
	free(c->cpname);
	free(c->cpval);
	c->cp_count = 1;
	c->cpname = S(cpname);
	c->cpval_fmt = fmt;
	c->cpval_size = size;
	c->cpval = vdup(fmt, size, val);
	return 0;
}

API void DshInitTCJ_CMD_ERR_INFO(TCJ_CMD_ERR_INFO *e, int acka, int err_flag, int errcode, const char *errtext)
{
	e->acka = acka;
	e->err_info = NULL;
	if ((err_flag & 0xff) != 0) {
		TERR_INFO *t = NEW(TERR_INFO);
		t->errcode = errcode;
		t->errtext = S(errtext);
		e->err_info = t;
	}
}

API void DshInitTPRJ_ERR_INFO(TPRJ_ERR_INFO *e, int prj_count, int acka, int n) { (void)prj_count; (void)n; memset(e, 0, sizeof *e); e->acka = acka; }
API int DshPutTPRJ_ERR_INFO(TPRJ_ERR_INFO *e, int code, const char *text) { return put_err(&e->err_list, &e->err_count, code, text); }
API int DshPutTPRJ_ERR_PRJID(TPRJ_ERR_INFO *e, const char *prjid) { pushp(&e->prj_list, &e->prj_count, S(prjid)); return 0; }
API void DshInitTPRJ_CMD_ERR_INFO(TPRJ_CMD_ERR_INFO *e, const char *prjobid, int acka, int n) { (void)n; memset(e, 0, sizeof *e); e->prjobid = S(prjobid); e->acka = acka; }
API int DshPutTPRJ_CMD_ERR_INFO(TPRJ_CMD_ERR_INFO *e, int code, const char *text) { return put_err(&e->err_list, &e->err_count, code, text); }
API void DshInitPrjInfo(TPRJ_INFO *p, const char *prjobid, int mf, int cj_index, int m_count, int method, int start, int ceid_count)
{
	(void)m_count; (void)ceid_count;
	memset(p, 0, sizeof *p);
	p->prjobid = S(prjobid);
	p->mf = mf;
	p->cj_index = cj_index;
	p->prrecipemethod = method;
	p->prprocessstart = start;
}

API int DshPutPrjRcpInfo(TPRJ_INFO *p, const TRCP_INFO *r)
{
	if (p->rcp) { sd_free(&d_TRCP_INFO, p->rcp); free(p->rcp); }
	p->rcp = deep(&d_TRCP_INFO, r);
	return 0;
}

API int DshPutPrjCarInfo(TPRJ_INFO *p, const TCAR_INFO *c) { pushp(&p->car_list, &p->car_count, deep(&d_TCAR_INFO, c)); return 0; }
API int DshPutPrjMid(TPRJ_INFO *p, const char *mid) { pushp(&p->mid_list, &p->m_count, S(mid)); return 0; }
API int DshPutPrjPauseCeid(TPRJ_INFO *p, int ceid) { pushi(&p->ceid_list, &p->ceid_count, ceid); return 0; }
API void DshInitTPRJ_CMD_INFO(TPRJ_CMD_INFO *c, const char *prjobid, const char *cmd, int n) { (void)n; memset(c, 0, sizeof *c); c->prjobid = S(prjobid); c->cmd = S(cmd); }
API int DshAddTPRJ_CMD_INFO(TPRJ_CMD_INFO *c, const char *name, int fmt, int size, const void *val) { pushp(&c->cp_list, &c->cp_count, para(fmt, size, val, name)); return 0; }

API void DshInitTPRJ_DEQ_INFO(TPRJ_DEQ_INFO *d, int n) { (void)n; d->prj_count = 0; d->prj_list = NULL; }
API int DshAddTPRJ_DEQ_INFO(TPRJ_DEQ_INFO *d, const char *prjid) { pushp(&d->prj_list, &d->prj_count, S(prjid)); return 0; }
API void DshInitTPRJ_LIST(TPRJ_LIST *l, int n) { (void)n; l->prj_count = 0; l->prj_list = NULL; }
API int DshAddTPRJ_LIST(TPRJ_LIST *l, const TPRJ_INFO *p) { pushp(&l->prj_list, &l->prj_count, deep(&d_TPRJ_INFO, p)); return 0; }

/* ---- substrates ---- */
API void DshInitSubstInfo(TSUBST_INFO *s, const char *substid, const char *acquired, const char *lotid, const char *locid,
	const char *source, const char *dest, const char *batch_locid, const char *pos, int id_status, int material_status,
	int proc_state, int state, int loc_state, int usage, int type)
{
	memset(s, 0, sizeof *s);
	s->substid = S(substid);
	s->acquiredID = S(acquired);
	s->lotID = S(lotid);
	s->subst_locID = S(locid);
	s->subst_source = S(source);
	s->subst_destination = S(dest);
	s->batch_locID = S(batch_locid);
	s->subst_pos_in_batch = S(pos);
	s->substIDstatus = id_status;
	s->material_status = material_status;
	s->subst_proc_state = proc_state;
	s->subst_state = state;
	s->subst_loc_state = loc_state;
	s->subst_usage = usage;
	s->subst_type = type;
}

API void DshInitSubstLocHist(TSUBST_LOC_HIST *h, int n) { (void)n; memset(h, 0, sizeof *h); }

API int DshAddSubstLocHist(TSUBST_LOC_HIST *h, const char *loc, const char *time_in, const char *time_out)
{
	int32_t n = h->count;
	pushp(&h->loc, &n, S(loc));
	n = h->count;
	pushp(&h->time_in, &n, S(time_in));
	pushp(&h->time_out, &h->count, S(time_out));
	return 0;
}

API int DshPutSubstLocHist(TSUBST_INFO *s, const char *loc, const char *time_in, const char *time_out) { return DshAddSubstLocHist(&s->hist, loc, time_in, time_out); }

/* ---- terminal services ---- */
API void DshInitTTERMTEXT_INFO(TTERMTEXT_INFO *t, int tid, int n) { (void)n; t->tid = tid; t->count = 0; t->text_list = NULL; }
API int DshAddTTERMTEXT_INFO(TTERMTEXT_INFO *t, const char *text) { pushp(&t->text_list, &t->count, S(text)); return 0; }
