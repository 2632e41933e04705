/*
 * Stand-in for the native GEM engine dshgemlib64.dll: the primary messages the program sends.
 * No peer is connected; the stand-in answers each one as a peer that accepts (the ack set to
 * the accepting value), logs the message with its arguments, and for an asynchronous send
 * (callback given) calls the callback with the caller's upara from its own thread. See gem.h.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdarg.h>
#include "gem.h"

/* checks the session, logs "SxFy args -> reply"; NULL when the message cannot be sent */
static eq_t *sending(int eqid, const char *fmt, ...) __attribute__((format(printf, 2, 3)));
static eq_t *sending(int eqid, const char *fmt, ...)
{
	char line[8192];
	va_list ap;
	eq_t *e = eq_get(eqid);
	va_start(ap, fmt);
	vsnprintf(line, sizeof line, fmt, ap);
	va_end(ap);
	if (!e || e->comm != 5) {
		slog(eqid, "%s not sent: %s", line, e ? "not communicating" : "equipment not set up");
		return NULL;
	}
	slog(eqid, "%s", line);
	return e;
}

/* reply holding one int (the ack): into *ack for send_wait, to the callback otherwise */
static int ack_reply(int eqid, int *ack, int val, cb_ptr_t cb, uintptr_t upara)
{
	int *copy;
	if (ack) *ack = val;
	if (cb) {
		copy = malloc(sizeof *copy);
		*copy = val;
		later_ptr(eqid, cb, copy, upara);
	}
	return 0;
}

static char *ids_text(const uint32_t *ids, int n, char *out, size_t outn)
{
	size_t k = 0;
	int i;
	out[0] = 0;
	for (i = 0; ids && i < n && k + 16 < outn; i++)
		k += snprintf(out + k, outn - k, "%s%u", i ? "," : "", ids[i]);
	return out;
}

API int GemSendS1F15(int eqid, int *oflack, cb_ptr_t cb, uintptr_t upara)
{
	if (!sending(eqid, "S1F15 request offline -> S1F16 OFLACK=0")) return -1;
	return ack_reply(eqid, oflack, 0, cb, upara);
}

API int GemSendS1F17(int eqid, int *onlack, cb_ptr_t cb, uintptr_t upara)
{
	if (!sending(eqid, "S1F17 request online -> S1F18 ONLACK=0")) return -1;
	return ack_reply(eqid, onlack, 0, cb, upara);
}

API int GemSendS2F17(int eqid, char *ddata, cb_def_t cb, uintptr_t upara)
{
	char t[32];
	time_text(t);
	if (!sending(eqid, "S2F17 date and time request -> S2F18 TIME=%s", t)) return -1;
	if (ddata) strcpy(ddata, t);
	later_def(eqid, cb, upara);
	return 0;
}

API int GemSendS2F31(int eqid, const char *datime, int *tiack, cb_ptr_t cb, uintptr_t upara)
{
	if (!sending(eqid, "S2F31 TIME=\"%s\" -> S2F32 TIACK=0", datime ? datime : "")) return -1;
	return ack_reply(eqid, tiack, 0, cb, upara);
}

API int GemSendS2F37(int eqid, const uint32_t *list, int count, int ceed, int *erack, cb_ptr_t cb, uintptr_t upara)
{
	char t[4096];
	if (!sending(eqid, "S2F37 CEED=%d ceid=[%s] -> S2F38 ERACK=0", ceed, ids_text(list, count, t, sizeof t))) return -1;
	return ack_reply(eqid, erack, 0, cb, upara);
}

API int GemSendS5F3(int eqid, uint32_t alid, int aled, int all_flag, int *ackc5, cb_ptr_t cb, uintptr_t upara)
{
	char t[16];
	snprintf(t, sizeof t, "%u", alid);
	if (!sending(eqid, "S5F3 ALED=%d alid=%s -> S5F4 ACKC5=0", aled, all_flag ? "all" : t)) return -1;
	return ack_reply(eqid, ackc5, 0, cb, upara);
}

API int GemSendS6F23(int eqid, int rsdc, int *rsda, cb_ptr_t cb, uintptr_t upara)
{
	if (!sending(eqid, "S6F23 RSDC=%d (%s) -> S6F24 RSDA=0", rsdc, rsdc ? "purge" : "transmit")) return -1;
	return ack_reply(eqid, rsda, 0, cb, upara);
}

API int GemSendS7F1(int eqid, const char *ppid, uint32_t length, int *ppgnt, cb_ptr_t cb, uintptr_t upara)
{
	if (!sending(eqid, "S7F1 PPID=\"%s\" LENGTH=%u -> S7F2 PPGNT=0", ppid ? ppid : "", length)) return -1;
	return ack_reply(eqid, ppgnt, 0, cb, upara);
}

API int GemSendS7F3(int eqid, const char *ppid, int *ackc7, cb_ptr_t cb, uintptr_t upara)
{
	char body[4096] = "";
	eq_t *e = eq_get(eqid);
	if (e) pp_body(e, ppid, body, sizeof body);
	if (!sending(eqid, "S7F3 PPID=\"%s\" PPBODY=\"%s\" -> S7F4 ACKC7=0", ppid ? ppid : "", body)) return -1;
	return ack_reply(eqid, ackc7, 0, cb, upara);
}

API int GemSendS7F17(int eqid, const char **ppid, int count, int *ackc7, cb_ptr_t cb, uintptr_t upara)
{
	char t[4096];
	size_t k = 0;
	int i;
	t[0] = 0;
	for (i = 0; ppid && i < count && k + 64 < sizeof t; i++)
		k += snprintf(t + k, sizeof t - k, "%s\"%s\"", i ? "," : "", ppid[i]);
	if (!sending(eqid, "S7F17 delete PPID=[%s] -> S7F18 ACKC7=0", t)) return -1;
	return ack_reply(eqid, ackc7, 0, cb, upara);
}

API int GemSendS7F29(int eqid, uint32_t length, int *ppgnt, cb_ptr_t cb, uintptr_t upara)
{
	if (!sending(eqid, "S7F29 process program verification inquire LENGTH=%u -> S7F30 PPGNT=0", length)) return -1;
	return ack_reply(eqid, ppgnt, 0, cb, upara);
}

API int GemSendS10F1(int eqid, int tid, const char *text, int *ackc10, cb_ptr_t cb, uintptr_t upara)
{
	if (!sending(eqid, "S10F1 TID=%d TEXT=\"%s\" -> S10F2 ACKC10=0", tid, text ? text : "")) return -1;
	return ack_reply(eqid, ackc10, 0, cb, upara);
}

API int GemSendS10F3(int eqid, int tid, const char *text, int *ackc10, cb_ptr_t cb, uintptr_t upara)
{
	if (!sending(eqid, "S10F3 TID=%d TEXT=\"%s\" -> S10F4 ACKC10=0", tid, text ? text : "")) return -1;
	return ack_reply(eqid, ackc10, 0, cb, upara);
}

API int GemSendS16F21(int eqid, int *prjobspace, cb_ptr_t cb, uintptr_t upara)
{
	if (!sending(eqid, "S16F21 PRJob space request -> S16F22 PRJOBSPACE=100")) return -1;
	return ack_reply(eqid, prjobspace, 100, cb, upara);
}

/* reply struct r: into *out for send_wait, a copy to the callback otherwise */
static int answer(int eqid, void *out, const void *r, size_t size, cb_ptr_t cb, uintptr_t upara)
{
	if (cb) {
		void *c = malloc(size);
		memcpy(c, r, size);
		later_ptr(eqid, cb, c, upara);
	} else if (out)
		memcpy(out, r, size);
	return 0;
}

#define TXT(T, p) sd_str(&d_##T, p, t, sizeof t)

/* sends whose reply only accepts: the reply struct stays zero (ack 0, no errors) */
#define ACCEPT(S, T, R, rsp) \
API int GemSend##S(int eqid, const T *info, R *er, cb_ptr_t cb, uintptr_t upara) \
{ \
	char t[8192]; \
	R r; \
	memset(&r, 0, sizeof r); \
	if (!sending(eqid, #S " %s -> " rsp, TXT(T, info))) return -1; \
	return answer(eqid, er, &r, sizeof r, cb, upara); \
}
ACCEPT(S2F41, TRCMD_INFO, TRCMD_HERR_INFO, "S2F42 HCACK=0")
ACCEPT(S2F43, TSPOOL_INFO, TSPOOL_ERR_INFO, "S2F44 RSACK=0")
ACCEPT(S2F45, TLIMIT_LIST, TLIMIT_ERR_LIST, "S2F46 VLAACK=0")
ACCEPT(S2F49, TERCMD_INFO, TERCMD_HERR_INFO, "S2F50 HCACK=0")
ACCEPT(S3F17, TCACT_INFO, TCACT_ERR_INFO, "S3F18 CAACK=0")
ACCEPT(S3F23, TPORTG_INFO, TCACT_ERR_INFO, "S3F24 CAACK=0")
ACCEPT(S3F25, TPORT_INFO, TCACT_ERR_INFO, "S3F26 CAACK=0")
ACCEPT(S3F27, TACCESS_INFO, TACCESS_ERR_INFO, "S3F28 CAACK=0")
ACCEPT(S14F11, TOBJ_INFO, TOBJ_S14_ERR_INFO, "S14F12 OBJACK=0")

/* sends answered by one int (ack) */
#define ACK(S, T, rsp, val) \
API int GemSend##S(int eqid, const T *info, int *ack, cb_ptr_t cb, uintptr_t upara) \
{ \
	char t[8192]; \
	if (!sending(eqid, #S " %s -> " rsp, TXT(T, info))) return -1; \
	return ack_reply(eqid, ack, val, cb, upara); \
}
ACK(S2F23, TTRACE_INFO, "S2F24 TIAACK=0", 0)
ACK(S2F33, TRP_LIST, "S2F34 DRACK=0", 0)
ACK(S2F35, TCE_LIST, "S2F36 LRACK=0", 0)
ACK(S10F5, TTERMTEXT_INFO, "S10F6 ACKC10=0", 0)
ACK(S7F23Ext, TFPP_INFO, "S7F24 ACKC7=0", 0)
ACK(S7F3_Ext, TPP_INFO, "S7F4 ACKC7=0", 0)

API int GemSendS7F27(int eqid, const TPP_PVS_LIST *l, cb_ptr_t cb, uintptr_t upara)
{
	char t[8192];
	if (!sending(eqid, "S7F27 %s -> S7F28", TXT(TPP_PVS_LIST, l))) return -1;
	return ack_reply(eqid, NULL, 0, cb, upara);
}

API int GemSendS7F23(int eqid, const char *ppid, int *ackc7, cb_ptr_t cb, uintptr_t upara)
{
	char t[8192];
	eq_t *e = eq_get(eqid);
	int i = e ? named_find(&e->fpps, ppid) : -1;
	t[0] = 0;
	if (i >= 0) TXT(TFPP_INFO, ((named_t *)e->fpps.p[i])->info);
	if (!sending(eqid, "S7F23 PPID=\"%s\" %s -> S7F24 ACKC7=0", ppid ? ppid : "", t)) return -1;
	return ack_reply(eqid, ackc7, 0, cb, upara);
}

API int GemSendS2F15(int eqid, const TV_VALUE_LIST *l, int *eac, cb_ptr_t cb, uintptr_t upara)
{
	char t[8192], v[1024];
	size_t k = 0;
	int i;
	t[0] = 0;
	for (i = 0; i < l->count && k + 64 < sizeof t; i++) {
		tv_value_x *x = ((void **)l->vv_list)[i];
		k += snprintf(t + k, sizeof t - k, "%s%u=%s", i ? " " : "", x->vid,
			x->v.format == F_L ? "L" : val_text(x->v.format, x->v.value, x->v.asize, v, sizeof v));
	}
	if (!sending(eqid, "S2F15 ecid=[%s] -> S2F16 EAC=0", t)) return -1;
	return ack_reply(eqid, eac, 0, cb, upara);
}

/* ---- sends the peer answers with data: taken from the stand-in's own tables ---- */
static void *value_of(eq_t *e, uint32_t vid, int *fmt, int *asize, int depth)
{
	var_t *v = var_live(e, var_find(e, vid, 'V'));
	TV_VALUE_LIST *l;
	int i;
	if (!v) { *fmt = F_L; *asize = 0; return NULL; }
	*fmt = v->fmt;
	*asize = v->asize;
	if (v->fmt != F_L) return vdup(v->fmt, v->asize, v->val);
	l = calloc(1, sizeof *l);
	for (i = 0; i < v->asize && depth < 8; i++) {
		TV_VALUE *x = calloc(1, sizeof *x);
		x->value = value_of(e, v->vids[i], &x->format, &x->asize, depth + 1);
		pushp(&l->vv_list, &l->count, x);
	}
	return l;
}

/* the ids asked for, or all of the kind when none is given */
static int ids_or_all(eq_t *e, char kind, const uint32_t *ids, int count, uint32_t **out)
{
	int i, n = 0;
	if (count > 0) { *out = malloc((size_t)count * 4); memcpy(*out, ids, (size_t)count * 4); return count; }
	*out = malloc((size_t)(e->vars.n + e->als.n + 1) * 4);
	for (i = 0; kind != 'A' && i < e->vars.n; i++)
		if (((var_t *)e->vars.p[i])->kind == kind) (*out)[n++] = ((var_t *)e->vars.p[i])->id;
	for (i = 0; kind == 'A' && i < e->als.n; i++) (*out)[n++] = ((alarm_t *)e->als.p[i])->id;
	return n;
}

/* values of the ids asked for (none: all of the kind), unknown ones as empty items */
static int values(int eqid, const char *sf, char kind, const uint32_t *ids, int count, TV_VALUE_LIST *out, cb_ptr_t cb, uintptr_t upara)
{
	char t[4096], v[8192];
	eq_t *e = eq_get(eqid);
	TV_VALUE_LIST r;
	uint32_t *l = NULL;
	int i, n = 0;
	memset(&r, 0, sizeof r);
	lock();
	if (e) n = ids_or_all(e, kind, ids, count, &l);
	for (i = 0; i < n; i++) {
		TV_VALUE *x = calloc(1, sizeof *x);
		var_t *w = var_find(e, l[i], 'V');
		if (w && w->kind == kind)
			x->value = value_of(e, l[i], &x->format, &x->asize, 0);
		else
			x->format = F_L;
		pushp(&r.vv_list, &r.count, x);
	}
	unlock();
	if (!sending(eqid, "%s id=[%s] -> %s %s", sf, ids_text(l, n, t, sizeof t), sf[1] == '1' ? "S1F4" : "S2F14",
		sd_str(&d_TV_VALUE_LIST, &r, v, sizeof v))) {
		sd_free(&d_TV_VALUE_LIST, &r);
		free(l);
		return -1;
	}
	free(l);
	return answer(eqid, out, &r, sizeof r, cb, upara);
}

API int GemSendS1F3(int eqid, const uint32_t *ids, int count, TV_VALUE_LIST *out, cb_ptr_t cb, uintptr_t upara) { return values(eqid, "S1F3", 'S', ids, count, out, cb, upara); }
API int GemSendS2F13(int eqid, const uint32_t *ids, int count, TV_VALUE_LIST *out, cb_ptr_t cb, uintptr_t upara) { return values(eqid, "S2F13", 'E', ids, count, out, cb, upara); }

API int GemSendS1F11(int eqid, const uint32_t *ids, int count, TSV_NAME_LIST *out, cb_ptr_t cb, uintptr_t upara)
{
	char t[4096];
	eq_t *e = sending(eqid, "S1F11 svid=[%s] -> S1F12 names", ids_text(ids, count, t, sizeof t));
	TSV_NAME_LIST r;
	uint32_t *l;
	int i, n;
	if (!e) return -1;
	memset(&r, 0, sizeof r);
	lock();
	n = ids_or_all(e, 'S', ids, count, &l);
	for (i = 0; i < n; i++) {
		struct { uint32_t vid; void *name, *units; } *x = calloc(1, sizeof *x);
		var_t *v = var_find(e, l[i], 'S');
		x->vid = l[i];
		x->name = S(v ? v->name : "");
		x->units = S(v ? v->units : "");
		pushp(&r.name_list, &r.count, x);
	}
	unlock();
	free(l);
	return answer(eqid, out, &r, sizeof r, cb, upara);
}

API int GemSendS2F29(int eqid, const uint32_t *ids, int count, TEC_NAME_LIST *out, cb_ptr_t cb, uintptr_t upara)
{
	char t[4096];
	eq_t *e = sending(eqid, "S2F29 ecid=[%s] -> S2F30 names", ids_text(ids, count, t, sizeof t));
	TEC_NAME_LIST r;
	uint32_t *l;
	int i, n;
	if (!e) return -1;
	memset(&r, 0, sizeof r);
	lock();
	n = ids_or_all(e, 'E', ids, count, &l);
	for (i = 0; i < n; i++) {
		TEC_NAME *x = calloc(1, sizeof *x);
		var_t *v = var_find(e, l[i], 'E');
		x->ecid = l[i];
		if (v) {
			x->name = S(v->name);
			x->units = S(v->units);
			x->format = v->fmt;
			x->asize = v->fmt == F_A || v->fmt == F_J ? 0 : 1;
			x->ecmin = v->min ? vdup(v->fmt, 1, v->min) : NULL;
			x->ecmax = v->max ? vdup(v->fmt, 1, v->max) : NULL;
			x->ecdef = v->nom ? vdup(v->fmt, 1, v->nom) : NULL;
		} else {
			x->name = S("");
			x->units = S("");
			x->format = F_A;
		}
		pushp(&r.name_list, &r.count, x);
	}
	unlock();
	free(l);
	return answer(eqid, out, &r, sizeof r, cb, upara);
}

API int GemSendS2F47(int eqid, const uint32_t *ids, int count, TLIMIT_RSP_LIST *out, cb_ptr_t cb, uintptr_t upara)
{
	char t[4096];
	eq_t *e = sending(eqid, "S2F47 vid=[%s] -> S2F48 limits", ids_text(ids, count, t, sizeof t));
	TLIMIT_RSP_LIST r;
	int i, j;
	if (!e) return -1;
	memset(&r, 0, sizeof r);
	lock();
	for (i = 0; i < e->vars.n; i++) {
		var_t *v = e->vars.p[i];
		TLIMIT_RSP_INFO *x;
		int want = count == 0 ? v->limit != NULL : 0;
		for (j = 0; j < count; j++) if (ids[j] == v->id) want = 1;
		if (!want) continue;
		x = calloc(1, sizeof *x);
		x->vid = v->id;
		x->units = S(v->units);
		x->format = v->fmt;
		x->asize = 1;
		x->limit_min = v->min ? vdup(v->fmt, 1, v->min) : NULL;
		x->limit_max = v->max ? vdup(v->fmt, 1, v->max) : NULL;
		for (j = 0; v->limit && j < v->limit->count; j++) {
			TLIMIT_ID_INFO *li = calloc(1, sizeof *li);
			li->limit_id = (uint32_t)((int32_t *)v->limit->limit_id)[j];
			li->upperdb = vdup(v->fmt, 1, ((void **)v->limit->upperdb)[j]);
			li->lowerdb = vdup(v->fmt, 1, ((void **)v->limit->lowerdb)[j]);
			pushp(&x->limitid_list, &x->limit_count, li);
		}
		pushp(&r.limit_list, &r.vid_count, x);
	}
	unlock();
	return answer(eqid, out, &r, sizeof r, cb, upara);
}

API int GemSendS5F5(int eqid, const uint32_t *ids, int count, TAL_S5F6_LIST *out, cb_ptr_t cb, uintptr_t upara)
{
	char t[4096];
	eq_t *e = sending(eqid, "S5F5 alid=[%s] -> S5F6 alarms", ids_text(ids, count, t, sizeof t));
	TAL_S5F6_LIST r;
	uint32_t *l;
	int i, n;
	if (!e) return -1;
	memset(&r, 0, sizeof r);
	lock();
	n = ids_or_all(e, 'A', ids, count, &l);
	for (i = 0; i < n; i++) {
		alarm_t *a = al_find(e, l[i]);
		TAL_S5F1_INFO *x;
		if (!a) continue;
		x = calloc(1, sizeof *x);
		x->alid = a->id;
		x->alcd = a->alcd | (a->set ? 128 : 0);
		x->altx = S(a->altx);
		pushp(&r.al_list, &r.count, x);
	}
	unlock();
	free(l);
	return answer(eqid, out, &r, sizeof r, cb, upara);
}

static void *stored(vec_t *v, const char *id, const sd_t *d)
{
	int i = named_find(v, id);
	void *c;
	if (i < 0) return NULL;
	c = malloc(d->size);
	sd_copy(d, c, ((named_t *)v->p[i])->info);
	return c;
}

API int GemSendS7F5(int eqid, const char *ppid, TPP_INFO *out, cb_ptr_t cb, uintptr_t upara)
{
	eq_t *e = sending(eqid, "S7F5 PPID=\"%s\" -> S7F6 process program", ppid ? ppid : "");
	TPP_INFO r, *p;
	if (!e) return -1;
	memset(&r, 0, sizeof r);
	lock();
	if ((p = stored(&e->pps, ppid, &d_TPP_INFO)) != NULL) { r = *p; free(p); }
	else r.ppid = S(ppid);
	unlock();
	return answer(eqid, out, &r, sizeof r, cb, upara);
}

API int GemSendS7F25(int eqid, const char *ppid, TFPP_INFO *out, cb_ptr_t cb, uintptr_t upara)
{
	eq_t *e = sending(eqid, "S7F25 PPID=\"%s\" -> S7F26 formatted process program", ppid ? ppid : "");
	TFPP_INFO r, *p;
	if (!e) return -1;
	memset(&r, 0, sizeof r);
	lock();
	if ((p = stored(&e->fpps, ppid, &d_TFPP_INFO)) != NULL) { r = *p; free(p); }
	else r.ppid = S(ppid);
	unlock();
	return answer(eqid, out, &r, sizeof r, cb, upara);
}

API int GemSendS7F19(int eqid, TPPID_LIST *out, cb_ptr_t cb, uintptr_t upara)
{
	eq_t *e = sending(eqid, "S7F19 current EPPD request -> S7F20 ppid list");
	TPPID_LIST r;
	int i;
	if (!e) return -1;
	memset(&r, 0, sizeof r);
	lock();
	for (i = 0; i < e->pps.n; i++) pushp(&r.ppid_list, &r.count, S(((named_t *)e->pps.p[i])->id));
	unlock();
	return answer(eqid, out, &r, sizeof r, cb, upara);
}

API int GemSendS16F19(int eqid, TPRJ_STATE_LIST *out, cb_ptr_t cb, uintptr_t upara)
{
	eq_t *e = sending(eqid, "S16F19 PRJob state request -> S16F20 states");
	TPRJ_STATE_LIST r;
	int i;
	if (!e) return -1;
	memset(&r, 0, sizeof r);
	lock();
	for (i = 0; i < e->prjs.n; i++) {
		int32_t n = r.prj_count;
		pushi(&r.state_list, &n, ((named_t *)e->prjs.p[i])->state);
		pushp(&r.prj_list, &r.prj_count, S(((named_t *)e->prjs.p[i])->id));
	}
	unlock();
	return answer(eqid, out, &r, sizeof r, cb, upara);
}

/* ---- S14, S15, S16 ---- */
API int GemSendS14F9(int eqid, const TOBJ_INFO *info, TOBJ_S14_ERR_INFO *er, cb_ptr_t cb, uintptr_t upara)
{
	char t[8192];
	TOBJ_S14_ERR_INFO r;
	TOBJ_INFO c;
	if (!sending(eqid, "S14F9 %s -> S14F10 OBJACK=0", TXT(TOBJ_INFO, info))) return -1;
	memset(&r, 0, sizeof r);
	sd_copy(&d_TOBJ_INFO, &c, info);
	r.objspec = c.objspec;
	r.attr_count = c.attr_count;
	r.attr_list = c.attr_list;
	free(c.objid);
	free(c.objtype);
	return answer(eqid, er, &r, sizeof r, cb, upara);
}

#define ZERO(R) R r; memset(&r, 0, sizeof r)

API int GemSendS15F3(int eqid, const char *nsspec, int cmd, TRCP_ERR_INFO *er, cb_ptr_t cb, uintptr_t upara)
{
	ZERO(TRCP_ERR_INFO);
	if (!sending(eqid, "S15F3 RMNSSPEC=\"%s\" RMNSCMD=%d -> S15F4 RMACK=0", nsspec ? nsspec : "", cmd)) return -1;
	return answer(eqid, er, &r, sizeof r, cb, upara);
}

API int GemSendS15F5(int eqid, const char *nsspec, const char *newns, TRCP_ERR_INFO *er, cb_ptr_t cb, uintptr_t upara)
{
	ZERO(TRCP_ERR_INFO);
	if (!sending(eqid, "S15F5 RMNSSPEC=\"%s\" RMNEWNS=\"%s\" -> S15F6 RMACK=0", nsspec ? nsspec : "", newns ? newns : "")) return -1;
	return answer(eqid, er, &r, sizeof r, cb, upara);
}

API int GemSendS15F7(int eqid, const char *objspec, TRCP_S15F8_INFO *er, cb_ptr_t cb, uintptr_t upara)
{
	ZERO(TRCP_S15F8_INFO);
	if (!sending(eqid, "S15F7 OBJSPEC=\"%s\" -> S15F8 RMACK=0 RMSPACE=100000", objspec ? objspec : "")) return -1;
	r.rmspace = 100000;
	return answer(eqid, er, &r, sizeof r, cb, upara);
}

API int GemSendS15F9(int eqid, const char *rcpspec, TRCP_S15F10_INFO *er, cb_ptr_t cb, uintptr_t upara)
{
	ZERO(TRCP_S15F10_INFO);
	if (!sending(eqid, "S15F9 RCPSPEC=\"%s\" -> S15F10 RMACK=0", rcpspec ? rcpspec : "")) return -1;
	r.rcpver = S("1");
	return answer(eqid, er, &r, sizeof r, cb, upara);
}

API int GemSendS15F13(int eqid, const TRCP_INFO *info, int updt, TRCP_ERR_INFO *er, cb_ptr_t cb, uintptr_t upara)
{
	char t[8192];
	ZERO(TRCP_ERR_INFO);
	if (!sending(eqid, "S15F13 RCPUPDT=%d %s -> S15F14 RMACK=0", updt, TXT(TRCP_INFO, info))) return -1;
	return answer(eqid, er, &r, sizeof r, cb, upara);
}

API int GemSendS15F17(int eqid, const char *rcpspec, int seccode, TRCP_S15F18_INFO *er, cb_ptr_t cb, uintptr_t upara)
{
	eq_t *e = eq_get(eqid);
	int i = e ? named_find(&e->rcps, rcpspec) : -1;
	ZERO(TRCP_S15F18_INFO);
	if (!sending(eqid, "S15F17 RCPSPEC=\"%s\" RCPSECCODE=%d -> S15F18 RMACK=0", rcpspec ? rcpspec : "", seccode)) return -1;
	lock();
	r.rcpbody = S(i >= 0 ? ((TRCP_INFO *)((named_t *)e->rcps.p[i])->info)->rcpbody : "");
	unlock();
	return answer(eqid, er, &r, sizeof r, cb, upara);
}

API int GemSendS16F5(int eqid, const TPRJ_CMD_INFO *info, TPRJ_CMD_ERR_INFO *er, cb_ptr_t cb, uintptr_t upara)
{
	char t[8192];
	ZERO(TPRJ_CMD_ERR_INFO);
	if (!sending(eqid, "S16F5 %s -> S16F6 ACKA=true", TXT(TPRJ_CMD_INFO, info))) return -1;
	r.prjobid = S(info->prjobid);
	r.acka = 1;
	return answer(eqid, er, &r, sizeof r, cb, upara);
}

static int prj_ack(int eqid, const char *sf, const sd_t *d, const void *info, char **ids, int n, TPRJ_ERR_INFO *er, cb_ptr_t cb, uintptr_t upara)
{
	char t[8192];
	TPRJ_ERR_INFO r;
	int i;
	if (!sending(eqid, "%s %s -> S16F%d ACKA=true", sf, sd_str(d, info, t, sizeof t), atoi(sf + 4) + 1)) return -1;
	memset(&r, 0, sizeof r);
	r.acka = 1;
	for (i = 0; i < n; i++) pushp(&r.prj_list, &r.prj_count, S(ids[i]));
	return answer(eqid, er, &r, sizeof r, cb, upara);
}

API int GemSendS16F11(int eqid, const TPRJ_INFO *info, TPRJ_ERR_INFO *er, cb_ptr_t cb, uintptr_t upara)
{
	char *id = info->prjobid;
	return prj_ack(eqid, "S16F11", &d_TPRJ_INFO, info, &id, 1, er, cb, upara);
}

API int GemSendS16F15(int eqid, const TPRJ_LIST *l, TPRJ_ERR_INFO *er, cb_ptr_t cb, uintptr_t upara)
{
	char *ids[256];
	int i, n = l->prj_count < 256 ? l->prj_count : 256;
	for (i = 0; i < n; i++) ids[i] = ((TPRJ_INFO *)((void **)l->prj_list)[i])->prjobid;
	return prj_ack(eqid, "S16F15", &d_TPRJ_LIST, l, ids, n, er, cb, upara);
}

API int GemSendS16F17(int eqid, const TPRJ_DEQ_INFO *d, TPRJ_ERR_INFO *er, cb_ptr_t cb, uintptr_t upara)
{
	return prj_ack(eqid, "S16F17", &d_TPRJ_DEQ_INFO, d, d->prj_list, d->prj_count, er, cb, upara);
}

API int GemSendS16F27(int eqid, const TCJ_CMD_INFO *info, TCJ_CMD_ERR_INFO *er, cb_ptr_t cb, uintptr_t upara)
{
	char t[8192];
	ZERO(TCJ_CMD_ERR_INFO);
	if (!sending(eqid, "S16F27 %s -> S16F28 ACKA=true", TXT(TCJ_CMD_INFO, info))) return -1;
	r.acka = 1;
	return answer(eqid, er, &r, sizeof r, cb, upara);
}
