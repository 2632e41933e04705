/*
 * Stand-in for the native GEM engine dshgemlib64.dll: values of the variables (V, SV, DV, EC),
 * collection events, reports and alarms kept in the stand-in's tables, event and alarm
 * notification. See gem.h.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include "gem.h"

/* the values the engine keeps itself: the clock and the communication state SVs */
var_t *var_live(eq_t *e, var_t *v)
{
	char t[32];
	if (v && v->id == e->rsv_sv[0] && v->fmt == F_A && v->max_asize >= 16) {
		time_text(t);
		memcpy(v->val, t, 17);
		v->asize = 16;
	} else if (v && v->id == e->rsv_sv[1] && v->fmt == F_U4 && v->asize == 1)
		memcpy(v->val, &e->comm, 4);
	return v;
}

static var_t *vget(int eqid, uint32_t id, char kind)
{
	eq_t *e = eq_get(eqid);
	return e ? var_live(e, var_find(e, id, kind)) : NULL;
}

static int v_count(int eqid, char kind)
{
	eq_t *e = eq_get(eqid);
	int i, n = 0;
	if (!e) return -1;
	lock();
	for (i = 0; i < e->vars.n; i++)
		if (kind == 'V' || ((var_t *)e->vars.p[i])->kind == kind) n++;
	unlock();
	return n;
}

static int v_get_val(int eqid, uint32_t id, char kind, unsigned char *val, int *size)
{
	var_t *v;
	int r = -1;
	lock();
	if ((v = vget(eqid, id, kind)) != NULL) {
		int n = v->fmt == F_L ? 0 : v->asize;
		if (val && n) memcpy(val, v->val, (size_t)n * unit_size(v->fmt));
		if (val && (v->fmt == F_A || v->fmt == F_J)) val[n] = 0;
		*size = n;
		r = 0;
	}
	unlock();
	return r;
}

static int v_set_val(int eqid, uint32_t id, char kind, const unsigned char *val, int size)
{
	var_t *v;
	int r = -1;
	char t[2048] = "";
	lock();
	if ((v = vget(eqid, id, kind)) != NULL && v->fmt != F_L && size >= 0 && (size <= v->max_asize || v->max_asize == 0)) {
		unsigned char *d = val_copy(v, val, val ? size : 0);
		free(v->val);
		v->val = d;
		v->asize = val ? size : 0;
		val_text(v->fmt, v->val, v->asize, t, sizeof t);
		r = 0;
	}
	unlock();
	if (r == 0 && kind == 'E') slog(eqid, "GemSetEcVal ecid=%u value=%s", id, t);
	return r;
}

static int v_check_val(int eqid, uint32_t id, char kind, const unsigned char *val, int size)
{
	var_t *v;
	int r = -1;
	lock();
	if ((v = vget(eqid, id, kind)) != NULL)
		r = val_check(v, val, size);
	unlock();
	return r;
}

static int v_resize(int eqid, uint32_t id, char kind, int n)
{
	var_t *v;
	int r = -1;
	lock();
	if ((v = vget(eqid, id, kind)) != NULL && v->fmt != F_L && n >= 0) {
		unsigned char *d;
		int keep = v->asize < n ? v->asize : n;
		if (v->fmt == F_A || v->fmt == F_J) {
			v->max_asize = n;
			v->asize = keep;
		} else {
			if (n > v->max_asize) v->max_asize = n;
			v->asize = n;
		}
		d = val_copy(v, v->val, keep);
		free(v->val);
		v->val = d;
		r = 0;
	}
	unlock();
	return r;
}

static int v_resize_vids(int eqid, uint32_t id, char kind, int n)
{
	var_t *v;
	int r = -1;
	lock();
	if ((v = vget(eqid, id, kind)) != NULL && v->fmt == F_L && n >= 0) {
		v->vids = realloc(v->vids, (size_t)(n + 1) * 4);
		if (n > v->asize) memset(v->vids + v->asize, 0, (size_t)(n - v->asize) * 4);
		v->asize = n;
		if (n > v->max_asize) v->max_asize = n;
		r = 0;
	}
	unlock();
	return r;
}

static int v_set_vid(int eqid, uint32_t id, char kind, uint32_t x, int pos)
{
	var_t *v;
	int r = -1;
	lock();
	if ((v = vget(eqid, id, kind)) != NULL && v->fmt == F_L && pos >= 0 && pos < v->asize) {
		v->vids[pos] = x;
		r = 0;
	}
	unlock();
	return r;
}

static int v_set_vids(int eqid, uint32_t id, char kind, const uint32_t *list, int n)
{
	var_t *v;
	int r = -1;
	lock();
	if ((v = vget(eqid, id, kind)) != NULL && v->fmt == F_L && n >= 0) {
		v->vids = realloc(v->vids, (size_t)(n + 1) * 4);
		if (n) memcpy(v->vids, list, (size_t)n * 4);
		v->asize = n;
		if (n > v->max_asize) v->max_asize = n;
		r = 0;
	}
	unlock();
	return r;
}

static int v_get_vids(int eqid, uint32_t id, char kind, uint32_t *buf, int max)
{
	var_t *v;
	int r = -1;
	lock();
	if ((v = vget(eqid, id, kind)) != NULL) {
		r = v->fmt == F_L ? (v->asize < max ? v->asize : max) : 0;
		if (r > 0) memcpy(buf, v->vids, (size_t)r * 4);
	}
	unlock();
	return r;
}

#define VAR_API(X, K) \
API int GemGet##X##Count(int eqid) { return v_count(eqid, K); } \
API int GemGet##X##Val(int eqid, uint32_t id, unsigned char *val, int *size) { return v_get_val(eqid, id, K, val, size); } \
API int GemSet##X##Val(int eqid, uint32_t id, const unsigned char *val, int size) { return v_set_val(eqid, id, K, val, size); } \
API int GemCheck##X##Val(int eqid, uint32_t id, const unsigned char *val, int size) { return v_check_val(eqid, id, K, val, size); } \
API int GemResize##X##Array(int eqid, uint32_t id, int n) { return v_resize(eqid, id, K, n); } \
API int GemResize##X##VidList(int eqid, uint32_t id, int n) { return v_resize_vids(eqid, id, K, n); } \
API int GemSet##X##VidList(int eqid, uint32_t id, uint32_t x, int pos) { return v_set_vid(eqid, id, K, x, pos); } \
API int GemSet##X##VidListAll(int eqid, uint32_t id, const uint32_t *list, int n) { return v_set_vids(eqid, id, K, list, n); } \
API int GemGet##X##ListVid(int eqid, uint32_t id, uint32_t *buf, int max) { return v_get_vids(eqid, id, K, buf, max); }

VAR_API(V, 'V')
VAR_API(Sv, 'S')
VAR_API(Dv, 'D')
VAR_API(Ec, 'E')

/* ---- collection events, reports, alarms ---- */
char *ce_text(eq_t *e, uint32_t ceid, char *out, size_t n)
{
	link_t *ce = link_find(&e->ces, ceid), *rp;
	size_t k = 0;
	int i, j;
	char t[1024];
	out[0] = 0;
	for (i = 0; ce && i < ce->n && k + 64 < n; i++) {
		k += snprintf(out + k, n - k, " rpid=%u[", ce->ids[i]);
		rp = link_find(&e->rps, ce->ids[i]);
		for (j = 0; rp && j < rp->n && k + 64 < n; j++) {
			var_t *v = var_live(e, var_find(e, rp->ids[j], 'V'));
			if (v && v->fmt == F_L) snprintf(t, sizeof t, "L[%d]", v->asize);
			else if (v) val_text(v->fmt, v->val, v->asize, t, sizeof t);
			else strcpy(t, "?");
			k += snprintf(out + k, n - k, "%s%u=%s", j ? " " : "", rp->ids[j], t);
		}
		k += snprintf(out + k, n - k, "]");
	}
	return out;
}

API int GemGetCeCount(int eqid) { eq_t *e = eq_get(eqid); return e ? e->ces.n : -1; }
API int GemGetRpCount(int eqid) { eq_t *e = eq_get(eqid); return e ? e->rps.n : -1; }
API int GemGetAlCount(int eqid) { eq_t *e = eq_get(eqid); return e ? e->als.n : -1; }

API int GemGetCeEnabled(int eqid, uint32_t ceid)
{
	eq_t *e = eq_get(eqid);
	link_t *l;
	int r = -1;
	lock();
	if (e && (l = link_find(&e->ces, ceid)) != NULL) r = l->enabled ? 1 : 0;
	unlock();
	return r;
}

API int GemSetCeEnabled(int eqid, uint32_t ceid, int on)
{
	eq_t *e = eq_get(eqid);
	link_t *l;
	int r = -1;
	lock();
	if (e && (l = link_find(&e->ces, ceid)) != NULL) { l->enabled = on ? 1 : 0; r = 0; }
	unlock();
	if (r == 0) slog(eqid, "GemSetCeEnabled ceid=%u on=%d", ceid, on);
	return r;
}

static int all_ids(vec_t *vec, int eqid, uint32_t id, uint32_t *out)
{
	link_t *l;
	int r = -1;
	lock();
	if (eq_get(eqid) && (l = link_find(vec, id)) != NULL) {
		if (out && l->n) memcpy(out, l->ids, (size_t)l->n * 4);
		r = l->n;
	}
	unlock();
	return r;
}

API int GemGetCeAllRpid(int eqid, uint32_t ceid, uint32_t *rpid) { return all_ids(&g_eq[eqid & 7].ces, eqid, ceid, rpid); }
API int GemGetRpAllVid(int eqid, uint32_t rpid, uint32_t *vid) { return all_ids(&g_eq[eqid & 7].rps, eqid, rpid, vid); }

static alarm_t *aget(int eqid, uint32_t alid)
{
	eq_t *e = eq_get(eqid);
	return e ? al_find(e, alid) : NULL;
}

API int GemGetAlEnabled(int eqid, uint32_t alid) { alarm_t *a = aget(eqid, alid); return a ? a->enabled : -1; }
API unsigned char GemGetAlcd(int eqid, uint32_t alid) { alarm_t *a = aget(eqid, alid); return a ? (unsigned char)(a->alcd | (a->set ? 128 : 0)) : 0; }
API uint32_t GemGetAlCeOn(int eqid, uint32_t alid) { alarm_t *a = aget(eqid, alid); return a ? a->ce_on : 0; }
API uint32_t GemGetAlCeOff(int eqid, uint32_t alid) { alarm_t *a = aget(eqid, alid); return a ? a->ce_off : 0; }

API int GemSetAlEnabled(int eqid, uint32_t alid, int on)
{
	alarm_t *a = aget(eqid, alid);
	if (!a) return -1;
	a->enabled = on ? 1 : 0;
	slog(eqid, "GemSetAlEnabled alid=%u on=%d", alid, on);
	return 0;
}

API int GemGetAlName(int eqid, uint32_t alid, char *name)
{
	alarm_t *a = aget(eqid, alid);
	if (!a) return -1;
	strcpy(name, a->name);
	return 0;
}

API int GemGetAltx(int eqid, uint32_t alid, char *altx)
{
	alarm_t *a = aget(eqid, alid);
	if (!a) return -1;
	strcpy(altx, a->altx);
	return 0;
}

/* S6F11 of ceid to the peer; 1 when the event is disabled and not sent */
static int send_event(int eqid, eq_t *e, uint32_t ceid, const char *why)
{
	char t[8192];
	link_t *ce = link_find(&e->ces, ceid);
	if (!ce) return -1;
	if (!ce->enabled) {
		slog(eqid, "S6F11 ceid=%u%s not sent: event disabled", ceid, why);
		return 1;
	}
	slog(eqid, "S6F11 ceid=%u%s%s -> S6F12 ACKC6=0", ceid, why, ce_text(e, ceid, t, sizeof t));
	return 0;
}

API int GemNotifyEvent(int eqid, uint32_t ceid, cb_id_t cb, uintptr_t upara)
{
	eq_t *e = eq_get(eqid);
	int r;
	if (!e) return -1;
	if (e->comm != 5) {
		slog(eqid, "S6F11 ceid=%u not sent: not communicating", ceid);
		return -1;
	}
	lock();
	r = send_event(eqid, e, ceid, "");
	unlock();
	if (r < 0) return r;
	later_id(eqid, cb, ceid, upara);
	return 0;
}

API int GemNotifyAlarm(int eqid, uint32_t alid, int on_off, cb_id_t cb, uintptr_t upara)
{
	eq_t *e = eq_get(eqid);
	alarm_t *a;
	if (!e || !(a = al_find(e, alid))) return -1;
	if (e->comm != 5) {
		slog(eqid, "S5F1 alid=%u not sent: not communicating", alid);
		return -1;
	}
	lock();
	a->set = on_off ? 1 : 0;
	slog(eqid, "S5F1 alid=%u alcd=%d %s altx=\"%s\" -> S5F2 ACKC5=0", alid, a->alcd | (a->set ? 128 : 0), a->set ? "set" : "clear", a->altx);
	if (a->set ? a->ce_on : a->ce_off)
		send_event(eqid, e, a->set ? a->ce_on : a->ce_off, a->set ? " (alarm set)" : " (alarm clear)");
	unlock();
	later_id(eqid, cb, alid, upara);
	return 0;
}
