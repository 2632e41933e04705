/*
 * Stand-in for the native GEM engine dshgemlib64.dll: the equipment's objects in the stand-in's
 * tables - variable, event, report and alarm information and lists, links, limits, spool
 * settings, and the named objects (traces, carriers, substrates, process programs, formatted
 * process programs, recipes, process jobs, control jobs), each kept as a copy of its struct.
 * See gem.h.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include "gem.h"

/* ---- lists ---- */
static TBIN_DLIST *bin_list(int n)
{
	TBIN_DLIST *l = calloc(1, sizeof *l);
	l->id_list = slots(n, 4);
	l->name_list = slots(n, sizeof(void *));
	return l;
}

static void bin_add(TBIN_DLIST *l, uint32_t id, const char *name)
{
	((uint32_t *)l->id_list)[l->count] = id;
	((char **)l->name_list)[l->count++] = S(name);
}

static int v_list(int eqid, char kind, void **out)
{
	eq_t *e = eq_get(eqid);
	TBIN_DLIST *l;
	int i;
	if (!e) return -1;
	lock();
	l = bin_list(e->vars.n);
	for (i = 0; i < e->vars.n; i++) {
		var_t *v = e->vars.p[i];
		if (kind == 'V' || v->kind == kind) bin_add(l, v->id, v->name);
	}
	unlock();
	*out = l;
	return 0;
}

API int GemGetVList(int eqid, void **l) { return v_list(eqid, 'V', l); }
API int GemGetSvList(int eqid, void **l) { return v_list(eqid, 'S', l); }
API int GemGetDvList(int eqid, void **l) { return v_list(eqid, 'D', l); }
API int GemGetEcList(int eqid, void **l) { return v_list(eqid, 'E', l); }

static int link_list(int eqid, size_t off, void **out)
{
	eq_t *e = eq_get(eqid);
	vec_t *v;
	TBIN_DLIST *l;
	int i;
	if (!e) return -1;
	lock();
	v = (vec_t *)((char *)e + off);
	l = bin_list(v->n);
	for (i = 0; i < v->n; i++) bin_add(l, ((link_t *)v->p[i])->id, ((link_t *)v->p[i])->name);
	unlock();
	*out = l;
	return 0;
}

API int GemGetCeList(int eqid, void **l) { return link_list(eqid, offsetof(eq_t, ces), l); }
API int GemGetRpList(int eqid, void **l) { return link_list(eqid, offsetof(eq_t, rps), l); }

API int GemGetAlList(int eqid, void **out)
{
	eq_t *e = eq_get(eqid);
	TBIN_DLIST *l;
	int i;
	if (!e) return -1;
	lock();
	l = bin_list(e->als.n);
	for (i = 0; i < e->als.n; i++) bin_add(l, ((alarm_t *)e->als.p[i])->id, ((alarm_t *)e->als.p[i])->name);
	unlock();
	*out = l;
	return 0;
}

/* ---- variable, event, report, alarm information ---- */
static void *items(const var_t *v, const unsigned char *src)
{
	int u = unit_size(v->fmt), n = v->asize > 0 ? v->asize : 1;
	unsigned char *d;
	if (!src || v->fmt == F_L) return NULL;
	if (v->fmt == F_A || v->fmt == F_J) return S((const char *)src);
	d = calloc((size_t)n, (size_t)u);
	memcpy(d, src, (size_t)u);
	return d;
}

static int v_info(int eqid, uint32_t id, char kind, TV_INFO *info)
{
	eq_t *e = eq_get(eqid);
	var_t *v;
	int i, j, k;
	if (!e) return -1;
	lock();
	if (!(v = var_live(e, var_find(e, id, kind)))) { unlock(); return -1; }
	memset(info, 0, sizeof *info);
	info->name = S(v->name);
	info->units = S(v->units);
	info->format = v->fmt;
	info->asize = v->asize;
	info->max_asize = v->max_asize;
	info->min_asize = v->min_asize;
	info->val = v->fmt == F_L ? NULL : vdup(v->fmt, v->asize, v->val);
	info->nominal = items(v, v->nom);
	info->max = items(v, v->max);
	info->min = items(v, v->min);
	info->limitid_count = v->limit ? v->limit->count : 0;
	info->ceid = slots(e->ces.n, 4);
	info->ce_name = slots(e->ces.n, sizeof(void *));
	for (i = 0; i < e->ces.n; i++) {
		link_t *ce = e->ces.p[i];
		int hit = 0;
		for (j = 0; j < ce->n && !hit; j++) {
			link_t *rp = link_find(&e->rps, ce->ids[j]);
			for (k = 0; rp && k < rp->n; k++) if (rp->ids[k] == id) hit = 1;
		}
		if (hit) {
			((int32_t *)info->ceid)[info->ce_count] = (int32_t)ce->id;
			((char **)info->ce_name)[info->ce_count++] = S(ce->name);
		}
	}
	unlock();
	return 0;
}

API int GemGetVInfo(int eqid, uint32_t id, TV_INFO *i) { return v_info(eqid, id, 'V', i); }
API int GemGetSvInfo(int eqid, uint32_t id, TV_INFO *i) { return v_info(eqid, id, 'S', i); }
API int GemGetDvInfo(int eqid, uint32_t id, TV_INFO *i) { return v_info(eqid, id, 'D', i); }
API int GemGetEcInfo(int eqid, uint32_t id, TV_INFO *i) { return v_info(eqid, id, 'E', i); }

API int GemGetVName(int eqid, uint32_t id, char *buf, int *size)
{
	eq_t *e = eq_get(eqid);
	var_t *v = e ? var_find(e, id, 'V') : NULL;
	if (!v) return -1;
	strcpy(buf, v->name);
	if (size) *size = (int)strlen(v->name);
	return 0;
}

API int GemGetVNameA(int eqid, uint32_t id, char *buf) { return GemGetVName(eqid, id, buf, NULL); }

static void names_of(eq_t *e, vec_t *of, const link_t *l, void **ids, void **names)
{
	int i;
	*ids = slots(l->n, 4);
	*names = slots(l->n, sizeof(void *));
	for (i = 0; i < l->n; i++) {
		const char *nm = "";
		if (of) { link_t *x = link_find(of, l->ids[i]); if (x) nm = x->name; }
		else { var_t *v = var_find(e, l->ids[i], 'V'); if (v) nm = v->name; }
		((int32_t *)*ids)[i] = (int32_t)l->ids[i];
		((char **)*names)[i] = S(nm);
	}
}

API int GemGetCeInfo(int eqid, uint32_t ceid, TCE_INFO *info)
{
	eq_t *e = eq_get(eqid);
	link_t *l;
	if (!e) return -1;
	lock();
	if (!(l = link_find(&e->ces, ceid))) { unlock(); return -1; }
	info->name = S(l->name);
	info->ceed = l->enabled;
	info->rp_count = l->n;
	names_of(e, &e->rps, l, &info->rpid, &info->rpname);
	unlock();
	return 0;
}

API int GemGetRpInfo(int eqid, uint32_t rpid, TRP_INFO *info)
{
	eq_t *e = eq_get(eqid);
	link_t *l;
	if (!e) return -1;
	lock();
	if (!(l = link_find(&e->rps, rpid))) { unlock(); return -1; }
	info->name = S(l->name);
	info->v_count = l->n;
	names_of(e, NULL, l, &info->vid, &info->vname);
	unlock();
	return 0;
}

API int GemGetAlInfo(int eqid, uint32_t alid, TAL_INFO *info)
{
	eq_t *e = eq_get(eqid);
	alarm_t *a = e ? al_find(e, alid) : NULL;
	if (!a) return -1;
	info->alid = a->id;
	info->name = S(a->name);
	info->alcd = a->alcd;
	info->altx = S(a->altx);
	info->enabled = a->enabled;
	return 0;
}

/* S2F35: the events' linked reports (none given: unlinked) */
API int GemSetCeRpLink(int eqid, const TCE_LIST *list)
{
	eq_t *e = eq_get(eqid);
	int i, j, r = 0;
	if (!e) return -1;
	lock();
	for (i = 0; i < list->count && r == 0; i++) {
		const TCE_LINK *k = ((void **)list->ce_list)[i];
		link_t *ce = k ? link_find(&e->ces, k->ceid) : NULL;
		if (!ce) { r = -1; break; }
		for (j = 0; j < k->count; j++)
			if (!link_find(&e->rps, ((uint32_t *)k->rpid_list)[j])) r = -1;
		if (r) break;
		free(ce->ids);
		ce->n = k->count;
		ce->ids = slots(k->count, 4);
		if (k->count) memcpy(ce->ids, k->rpid_list, (size_t)k->count * 4);
	}
	unlock();
	return r;
}

static void rp_drop(eq_t *e, int i)
{
	link_t *rp = e->rps.p[i];
	int c, j;
	for (c = 0; c < e->ces.n; c++) {
		link_t *ce = e->ces.p[c];
		for (j = 0; j < ce->n; j++)
			if (ce->ids[j] == rp->id) { memmove(ce->ids + j, ce->ids + j + 1, (size_t)(ce->n - j - 1) * 4); ce->n--; j--; }
	}
	free(rp->name);
	free(rp->ids);
	free(rp);
	vec_del(&e->rps, i);
}

/* S2F33: defines reports; a report without VIDs, or an empty list, deletes */
API int GemSetRpVLink(int eqid, const TRP_LIST *list)
{
	eq_t *e = eq_get(eqid);
	int i, j, r = 0;
	if (!e) return -1;
	lock();
	if (list->count == 0)
		while (e->rps.n) rp_drop(e, e->rps.n - 1);
	for (i = 0; i < list->count && r == 0; i++) {
		const TRP_DEFINE *d = ((void **)list->rp_list)[i];
		link_t *rp;
		if (!d) { r = -1; break; }
		for (j = 0; j < d->count; j++)
			if (!var_find(e, ((uint32_t *)d->vid_list)[j], 'V')) r = -1;
		if (r) break;
		for (j = 0; j < e->rps.n; j++)
			if (((link_t *)e->rps.p[j])->id == d->rpid) break;
		if (d->count == 0) { if (j < e->rps.n) rp_drop(e, j); continue; }
		if (j == e->rps.n) {
			char nm[32];
			rp = calloc(1, sizeof *rp);
			rp->id = d->rpid;
			snprintf(nm, sizeof nm, "RP%u", d->rpid);
			rp->name = S(nm);
			vec_add(&e->rps, rp);
		} else
			rp = e->rps.p[j];
		free(rp->ids);
		rp->n = d->count;
		rp->ids = slots(d->count, 4);
		memcpy(rp->ids, d->vid_list, (size_t)d->count * 4);
	}
	unlock();
	return r;
}

/* ---- limits ---- */
API int GemSetVLimit(int eqid, uint32_t vid, const TLIMIT_INFO *l)
{
	eq_t *e = eq_get(eqid);
	var_t *v = e ? var_find(e, vid, 'V') : NULL;
	if (!v || v->fmt == F_L || v->fmt == F_A || v->fmt == F_J) return -1;
	lock();
	if (v->limit) sd_free(&d_TLIMIT_INFO, v->limit); else v->limit = malloc(sizeof *v->limit);
	sd_copy(&d_TLIMIT_INFO, v->limit, l);
	unlock();
	return 0;
}

API int GemGetVLimit(int eqid, uint32_t vid, TLIMIT_INFO *l)
{
	eq_t *e = eq_get(eqid);
	var_t *v = e ? var_find(e, vid, 'V') : NULL;
	if (!v || !v->limit) return -1;
	lock();
	sd_copy(&d_TLIMIT_INFO, l, v->limit);
	unlock();
	return 0;
}

API int GemDelVLimit(int eqid, uint32_t vid)
{
	eq_t *e = eq_get(eqid);
	var_t *v = e ? var_find(e, vid, 'V') : NULL;
	if (!v || !v->limit) return -1;
	lock();
	sd_free(&d_TLIMIT_INFO, v->limit);
	free(v->limit);
	v->limit = NULL;
	unlock();
	return 0;
}

API int GemGetVLimitArraySize(int eqid, uint32_t vid, int *asize)
{
	eq_t *e = eq_get(eqid);
	var_t *v = e ? var_find(e, vid, 'V') : NULL;
	if (!v) return -1;
	*asize = v->asize;
	return 0;
}

API int GemGetVLimitFormat(int eqid, uint32_t vid, int *fmt)
{
	eq_t *e = eq_get(eqid);
	var_t *v = e ? var_find(e, vid, 'V') : NULL;
	if (!v) return -1;
	*fmt = v->fmt;
	return 0;
}

API int GemSetupVLimitEventList(int eqid, uintptr_t evt)
{
	eq_t *e = eq_get(eqid);
	if (!e) return -1;
	e->limit_evt = evt;
	return 0;
}

/* no variable crosses a limit on its own: no event is ever waiting */
API int GemGetVLimitEventList(int eqid, TVLIMIT_EVENT_INFO *info) { (void)eqid; (void)info; return -1; }
API void GemTerminateVLimitEventList(int eqid) { eq_t *e = eq_get(eqid); if (e) e->limit_evt = 0; }

/* ---- spool ---- */
API int GemGetSpoolInfo(int eqid, int stream, int *funcs)
{
	eq_t *e = eq_get(eqid);
	if (!e || stream < 0 || stream > 255) return -1;
	memcpy(funcs, &e->spool[stream][1], (size_t)e->spool[stream][0] * sizeof(int));
	return e->spool[stream][0];
}

API int GemSetSpoolInfo(int eqid, int stream, int n, const int *funcs)
{
	eq_t *e = eq_get(eqid);
	if (!e || stream < 0 || stream > 255 || n < 0 || n > 32) return -1;
	e->spool[stream][0] = n;
	memcpy(&e->spool[stream][1], funcs, (size_t)n * sizeof(int));
	return 0;
}

API int GemResetSpoolInfo(int eqid, int stream)
{
	eq_t *e = eq_get(eqid);
	if (!e || stream < 0 || stream > 255) return -1;
	e->spool[stream][0] = 0;
	return 0;
}

API int GemResetAllSpoolInfo(int eqid)
{
	eq_t *e = eq_get(eqid);
	int s;
	if (!e) return -1;
	for (s = 0; s < 256; s++) e->spool[s][0] = 0;
	return 0;
}

/* ---- named objects ---- */
enum { K_TR, K_CAR, K_SUBST, K_PP, K_FPP, K_RCP, K_PRJ, K_CJ };
static const sd_t *const kd[] = { &d_TTRACE_INFO, &d_TCAR_INFO, &d_TSUBST_INFO, &d_TPP_INFO, &d_TFPP_INFO,
	&d_TRCP_INFO, &d_TPRJ_INFO, &d_TOBJ_INFO };

static vec_t *kv(eq_t *e, int k)
{
	vec_t *v[] = { &e->trs, &e->cars, &e->substs, &e->pps, &e->fpps, &e->rcps, &e->prjs, &e->cjs };
	return v[k];
}

static named_t *nget(int eqid, int k, const char *id)
{
	eq_t *e = eq_get(eqid);
	int i = e ? named_find(kv(e, k), id) : -1;
	return i < 0 ? NULL : kv(e, k)->p[i];
}

/* a new entry whose struct holds only its id (the first field of each) */
static named_t *nadd(eq_t *e, int k, const char *id)
{
	named_t *o = calloc(1, sizeof *o);
	o->id = S(id);
	o->info = calloc(1, kd[k]->size);
	*(char **)o->info = S(id);
	vec_add(kv(e, k), o);
	return o;
}

static int o_alloc(int eqid, int k, const char *id, int *index)
{
	eq_t *e = eq_get(eqid);
	int r = -1;
	if (!e || !id || !*id) return -1;
	lock();
	if (named_find(kv(e, k), id) < 0) {
		nadd(e, k, id);
		r = 0;
		if (index) *index = kv(e, k)->n - 1;
	}
	unlock();
	return r;
}

static int o_get(int eqid, int k, const char *id, void *out)
{
	named_t *o;
	int r = -1;
	lock();
	if ((o = nget(eqid, k, id)) != NULL) { sd_copy(kd[k], out, o->info); r = 0; }
	unlock();
	return r;
}

/* a set of an id not yet allocated allocates it */
static int o_set(int eqid, int k, const void *in)
{
	eq_t *e = eq_get(eqid);
	const char *id = in ? *(char *const *)in : NULL;
	named_t *o;
	if (!e || !id || !*id) return -1;
	lock();
	if (!(o = nget(eqid, k, id))) o = nadd(e, k, id);
	sd_free(kd[k], o->info);
	sd_copy(kd[k], o->info, in);
	unlock();
	return 0;
}

static void ndel(vec_t *v, int i, const sd_t *d)
{
	named_t *o = v->p[i];
	sd_free(d, o->info);
	free(o->info);
	free(o->id);
	free(o);
	vec_del(v, i);
}

static int o_del(int eqid, int k, const char *id)
{
	eq_t *e = eq_get(eqid);
	int i, r = -1;
	if (!e) return -1;
	lock();
	if ((i = named_find(kv(e, k), id)) >= 0) { ndel(kv(e, k), i, kd[k]); r = 0; }
	unlock();
	return r;
}

static int o_list(int eqid, int k, void **out)
{
	eq_t *e = eq_get(eqid);
	TTEXT_DLIST *l;
	vec_t *v;
	int i;
	if (!e) return -1;
	lock();
	v = kv(e, k);
	l = calloc(1, sizeof *l);
	l->id_list = slots(v->n, sizeof(void *));
	l->name_list = slots(v->n, sizeof(void *));
	for (i = 0; i < v->n; i++) {
		named_t *o = v->p[i];
		const char *nm = NULL;
		if (k == K_PP) nm = ((TPP_INFO *)o->info)->name;
		else if (k == K_FPP) nm = ((TFPP_INFO *)o->info)->name;
		else if (k == K_RCP) nm = ((TRCP_INFO *)o->info)->name;
		((char **)l->id_list)[i] = S(o->id);
		((char **)l->name_list)[i] = S(nm ? nm : o->id);
	}
	l->count = v->n;
	unlock();
	*out = l;
	return 0;
}

static int o_count(int eqid, int k) { eq_t *e = eq_get(eqid); return e ? kv(e, k)->n : -1; }

static int o_index(int eqid, int k, const char *id, int *index)
{
	eq_t *e = eq_get(eqid);
	int i = e ? named_find(kv(e, k), id) : -1;
	if (i < 0) return -1;
	*index = i;
	return 0;
}

#define OBJ_API(X, T, K) \
API int GemAlloc##X##Info(int eqid, const char *id, int *index) { return o_alloc(eqid, K, id, index); } \
API int GemGet##X##Info(int eqid, const char *id, T *out) { return o_get(eqid, K, id, out); } \
API int GemSet##X##Info(int eqid, const T *in) { return o_set(eqid, K, in); } \
API int GemDel##X##Info(int eqid, const char *id) { return o_del(eqid, K, id); } \
API int GemGet##X##List(int eqid, void **list) { return o_list(eqid, K, list); } \
API int GemGet##X##IdIndex(int eqid, const char *id, int *index) { return o_index(eqid, K, id, index); }

OBJ_API(Tr, TTRACE_INFO, K_TR)
OBJ_API(Car, TCAR_INFO, K_CAR)
OBJ_API(Subst, TSUBST_INFO, K_SUBST)
OBJ_API(Pp, TPP_INFO, K_PP)
OBJ_API(Fpp, TFPP_INFO, K_FPP)
OBJ_API(Rcp, TRCP_INFO, K_RCP)
OBJ_API(Prj, TPRJ_INFO, K_PRJ)
OBJ_API(Cj, TOBJ_INFO, K_CJ)

API int GemGetTraceCount(int eqid) { return o_count(eqid, K_TR); }
API int GemGetCarCount(int eqid) { return o_count(eqid, K_CAR); }
API int GemGetSubstCount(int eqid) { return o_count(eqid, K_SUBST); }
API int GemGetPpCount(int eqid) { return o_count(eqid, K_PP); }
API int GemGetRcpCount(int eqid) { return o_count(eqid, K_RCP); }
API int GemGetPrjCount(int eqid) { return o_count(eqid, K_PRJ); }
API int GemGetCjCount(int eqid) { return o_count(eqid, K_CJ); }
API int GemGetDefaultCarCapacity(int eqid) { return eq_get(eqid) ? 25 : -1; }

API int GemDelAllTrInfo(int eqid)
{
	eq_t *e = eq_get(eqid);
	if (!e) return -1;
	lock();
	while (e->trs.n) ndel(&e->trs, e->trs.n - 1, kd[K_TR]);
	unlock();
	return 0;
}

API int GemEnableTrace(int eqid, const char *trid)
{
	named_t *o = nget(eqid, K_TR, trid);
	TTRACE_INFO *t;
	char s[2048];
	if (!o) return -1;
	t = o->info;
	slog(eqid, "trace %s enabled: S6F1 every %s, %d samples, %d per report, %s", trid, t->dsper ? (char *)t->dsper : "",
		t->totsmp, t->repgsz, sd_str(&d_TTRACE_INFO, t, s, sizeof s));
	return 0;
}

static int o_state(int eqid, int k, const char *id, int set, int *state)
{
	named_t *o = nget(eqid, k, id);
	if (!o) return -1;
	if (set) o->state = *state; else *state = o->state;
	return 0;
}

API int GemSetCjState(int eqid, const char *id, int state) { return o_state(eqid, K_CJ, id, 1, &state); }
API int GemGetCjState(int eqid, const char *id, int *state) { return o_state(eqid, K_CJ, id, 0, state); }
API int GemSetPrjState(int eqid, const char *id, int state) { return o_state(eqid, K_PRJ, id, 1, &state); }
API int GemGetPrjState(int eqid, const char *id, int *state) { return o_state(eqid, K_PRJ, id, 0, state); }

API int GemRenameRcpId(int eqid, const char *id, const char *new_id)
{
	named_t *o;
	int r = -1;
	lock();
	if ((o = nget(eqid, K_RCP, id)) != NULL && !nget(eqid, K_RCP, new_id)) {
		free(o->id);
		o->id = S(new_id);
		free(((TRCP_INFO *)o->info)->rcpspec);
		((TRCP_INFO *)o->info)->rcpspec = S(new_id);
		r = 0;
	}
	unlock();
	return r;
}

/* carrier attributes */
static TCAR_INFO *car(int eqid, const char *id)
{
	named_t *o = nget(eqid, K_CAR, id);
	return o ? o->info : NULL;
}

#define CAR_INT(X, f) API int GemSetCar##X(int eqid, const char *id, int x) { TCAR_INFO *c = car(eqid, id); if (!c) return -1; c->f = x; return 0; }
#define CAR_STR(X, f) API int GemSetCar##X(int eqid, const char *id, const char *x) { TCAR_INFO *c = car(eqid, id); if (!c) return -1; lock(); free(c->f); c->f = S(x); unlock(); return 0; }
CAR_INT(AccessStatus, acc_status)
CAR_INT(Capacity, capacity)
CAR_INT(IdStatus, id_status)
CAR_INT(MapStatus, map_status)
CAR_INT(State, state)
CAR_STR(Location, location)
CAR_STR(Usage, usage)

/* PP, RCP and CAR lines of the definition file */
const char *obj_def(eq_t *e, char **t, int n)
{
	if (!strcmp(t[0], "PP") && n == 3)
		((TPP_INFO *)nadd(e, K_PP, t[1])->info)->ppbody = S(t[2]);
	else if (!strcmp(t[0], "RCP") && n == 3)
		((TRCP_INFO *)nadd(e, K_RCP, t[1])->info)->rcpbody = S(t[2]);
	else if (!strcmp(t[0], "CAR") && n == 3)
		((TCAR_INFO *)nadd(e, K_CAR, t[1])->info)->capacity = atoi(t[2]);
	else if (!strcmp(t[0], "TR") && n >= 5) {
		TTRACE_INFO *r = nadd(e, K_TR, t[1])->info;
		int i;
		r->dsper = S(t[2]);
		r->dsper_time = DshDsperToBin(t[2]);
		r->totsmp = atoi(t[3]);
		r->repgsz = atoi(t[4]);
		r->svid_count = n - 5;
		r->svid_list = slots(n - 5, 4);
		for (i = 5; i < n; i++) ((uint32_t *)r->svid_list)[i - 5] = (uint32_t)strtoul(t[i], NULL, 0);
	} else
		return "unknown kind or wrong number of fields";
	return NULL;
}

void pp_body(eq_t *e, const char *ppid, char *out, size_t n)
{
	int i = named_find(&e->pps, ppid);
	TPP_INFO *p = i < 0 ? NULL : ((named_t *)e->pps.p[i])->info;
	snprintf(out, n, "%s", p && p->ppbody ? (char *)p->ppbody : "");
}

void obj_clear(eq_t *e)
{
	int k;
	for (k = 0; k <= K_CJ; k++) {
		vec_t *v = kv(e, k);
		while (v->n) ndel(v, v->n - 1, kd[k]);
		free(v->p);
	}
}
