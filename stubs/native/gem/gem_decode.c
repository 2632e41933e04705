/*
 * Stand-in for the native GEM engine dshgemlib64.dll: the decoders of received primary messages
 * (DshDecode*, SEMI E5 message structures). Each reads the message's SECS-II items into the
 * caller's struct, allocating what the struct points to (the matching DshFree* releases it), and
 * returns 0, or -1 with the struct emptied when the message does not hold the expected items.
 * See gem.h.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include "gem.h"

/* a reader of a message body; once bad, every read gives nothing */
typedef struct { const unsigned char *p, *end; int bad; } rd_t;

/* the layout TRCMD_PARA, TERCMD_PARA, TPORT(G)_PARA, TRCP_PARA, TGSV_PARA and TCTRL_RULE share */
typedef struct { char *name; int32_t fmt, size; void *val; } para_t;

/* the stand-in's names of the reticle transfer job attributes (the library's TRTC_ATTRINDEX) */
static const char *rtc_attrs[] = { "ChuckID", "RecipeID", "SetCount", "ReturnMode", "Override", "SlotMap",
	"JobID", "SlotCalList", "CalSlotMap", "PodTranFlag" };

static rd_t rd(const DshMessage *m)
{
	rd_t r = { m->buffer, (const unsigned char *)m->buffer + (m->buffer ? m->length : 0), !m->buffer };
	return r;
}

static int item(rd_t *r, int *fmt, int *n, const unsigned char **d)
{
	if (r->bad || sx_get(&r->p, r->end, fmt, n, d)) { r->bad = 1; return -1; }
	return 0;
}

/* the format of the next item, -1 if there is none */
static int peek(const rd_t *r)
{
	rd_t c = *r;
	int fmt, n;
	const unsigned char *d;
	return item(&c, &fmt, &n, &d) ? -1 : fmt;
}

/* a list header of n elements (any number when n < 0); its element count */
static int list(rd_t *r, int n)
{
	int fmt, cnt;
	const unsigned char *d;
	if (item(r, &fmt, &cnt, &d)) return 0;
	if (fmt != F_L || (n >= 0 && cnt != n)) { r->bad = 1; return 0; }
	return cnt;
}

static int64_t first(int fmt, const unsigned char *d)
{
	union { int8_t i1; int16_t i2; int32_t i4; int64_t i8; uint16_t u2; uint32_t u4; float f4; double f8; unsigned char b[8]; } v = { .i8 = 0 };
	sx_host(fmt, d, 1, v.b);
	switch (fmt) {
	case F_I1: return v.i1;
	case F_I2: return v.i2;
	case F_I4: return v.i4;
	case F_I8: case F_U8: return v.i8;
	case F_U2: return v.u2;
	case F_U4: return v.u4;
	case F_F4: return (int64_t)v.f4;
	case F_F8: return (int64_t)v.f8;
	}
	return v.b[0];
}

/* a number item (its first element) */
static int32_t num(rd_t *r)
{
	int fmt, n;
	const unsigned char *d;
	if (item(r, &fmt, &n, &d)) return 0;
	if (fmt == F_L || fmt == F_A || fmt == F_J || n < 1) { r->bad = 1; return 0; }
	return (int32_t)first(fmt, d);
}

/* a text item, or the text of a number item */
static char *str(rd_t *r)
{
	int fmt, n;
	const unsigned char *d;
	char *s, t[24];
	if (item(r, &fmt, &n, &d)) return NULL;
	if (fmt == F_L) { r->bad = 1; return NULL; }
	if (fmt != F_A && fmt != F_J) {
		t[0] = 0;
		if (n > 0) snprintf(t, sizeof t, "%lld", (long long)first(fmt, d));
		return S(t);
	}
	s = malloc((size_t)n + 1);
	memcpy(s, d, (size_t)n);
	s[n] = 0;
	return s;
}

/* any item but a list, in host order (a text ends with a 0) */
static void *val(rd_t *r, int32_t *fmt, int32_t *size)
{
	int f, n;
	const unsigned char *d;
	void *v;
	if (item(r, &f, &n, &d)) return NULL;
	if (f == F_L) { r->bad = 1; return NULL; }
	*fmt = f;
	*size = n;
	v = calloc((size_t)vbytes(f, n) + 1, 1);
	sx_host(f, d, n, v);
	return v;
}

static void *body(rd_t *r)
{
	int32_t f, n;
	return val(r, &f, &n);
}

static void skip(rd_t *r, int depth)
{
	int fmt, n, i;
	const unsigned char *d;
	if (item(r, &fmt, &n, &d) || fmt != F_L) return;
	if (depth > 16) r->bad = 1;
	for (i = 0; i < n && !r->bad; i++) skip(r, depth + 1);
}

/* a value; a list becomes para_t*[size] of its elements, named where an element is L,2 <text> <value> */
static void para_val(rd_t *r, para_t *p, int depth)
{
	int i;
	if (peek(r) != F_L) { p->val = val(r, &p->fmt, &p->size); return; }
	p->fmt = F_L;
	p->size = list(r, -1);
	p->val = slots(p->size, sizeof(void *));
	if (depth > 8) r->bad = 1;
	for (i = 0; i < p->size && !r->bad; i++) {
		para_t *e = calloc(1, sizeof *e);
		rd_t c = *r;
		((void **)p->val)[i] = e;
		if (list(&c, 2) == 2 && (peek(&c) == F_A || peek(&c) == F_J)) {
			*r = c;
			e->name = str(r);
		}
		para_val(r, e, depth + 1);
	}
}

/* L,n <L,2 <name> <value>> */
static void paras(rd_t *r, void **arr, int32_t *count)
{
	int i, n = list(r, -1);
	for (i = 0; i < n && !r->bad; i++) {
		para_t *p = calloc(1, sizeof *p);
		pushp(arr, count, p);
		list(r, 2);
		p->name = str(r);
		para_val(r, p, 0);
	}
}

static void texts(rd_t *r, void **arr, int32_t *count)
{
	int i, n = list(r, -1);
	for (i = 0; i < n && !r->bad; i++) pushp(arr, count, str(r));
}

static void nums(rd_t *r, void **arr, int32_t *count)
{
	int i, n = list(r, -1);
	for (i = 0; i < n && !r->bad; i++) pushi(arr, count, num(r));
}

static int done(const rd_t *r, const sd_t *d, void *info)
{
	if (!r->bad) return 0;
	sd_free(d, info);
	memset(info, 0, d->size);
	return -1;
}

#define BEGIN rd_t r = rd(m); memset(info, 0, sizeof *info)

/* ---- stream 2 ---- */
API int DshDecodeS2F23(const DshMessage *m, TTRACE_INFO *info)
{
	BEGIN;
	list(&r, 5);
	info->trid = str(&r);
	info->dsper = str(&r);
	info->dsper_time = DshDsperToBin(info->dsper);
	info->totsmp = num(&r);
	info->repgsz = num(&r);
	nums(&r, &info->svid_list, &info->svid_count);
	return done(&r, &d_TTRACE_INFO, info);
}

API int DshDecodeS2F41(const DshMessage *m, TRCMD_INFO *info)
{
	BEGIN;
	list(&r, 2);
	info->rcmd = str(&r);
	paras(&r, &info->list, &info->cp_count);
	return done(&r, &d_TRCMD_INFO, info);
}

API int DshDecodeS2F43(const DshMessage *m, TSPOOL_INFO *info)
{
	int i, n;
	BEGIN;
	n = list(&r, -1);
	for (i = 0; i < n && !r.bad; i++) {
		TSTRE_INFO *s = calloc(1, sizeof *s);
		pushp(&info->stre_list, &info->s_count, s);
		list(&r, 2);
		s->stream = num(&r);
		nums(&r, &s->func_list, &s->f_count);
	}
	return done(&r, &d_TSPOOL_INFO, info);
}

/* L,2 DATAID L,m <L,2 VID L,n <L,2 LIMITID L,2 <UPPERDB LOWERDB> (L,0: none)>> */
API int DshDecodeS2F45(const DshMessage *m, TLIMIT_LIST *info)
{
	int i, j, n, k, id, c;
	BEGIN;
	list(&r, 2);
	free(str(&r));
	n = list(&r, -1);
	for (i = 0; i < n && !r.bad; i++) {
		TLIMIT_INFO *l = calloc(1, sizeof *l);
		pushp(&info->limit_list, &info->count, l);
		list(&r, 2);
		l->vid = (uint32_t)num(&r);
		k = list(&r, -1);
		for (j = 0; j < k && !r.bad; j++) {
			int32_t t = l->count;
			list(&r, 2);
			id = num(&r);
			if ((c = list(&r, -1)) != 0 && c != 2) r.bad = 1;
			pushi(&l->limit_id, &t, id);
			t = l->count;
			pushp(&l->upperdb, &t, c ? val(&r, &l->format, &l->asize) : NULL);
			pushp(&l->lowerdb, &l->count, c ? val(&r, &l->format, &l->asize) : NULL);
		}
	}
	return done(&r, &d_TLIMIT_LIST, info);
}

API int DshDecodeS2F49(const DshMessage *m, TERCMD_INFO *info)
{
	BEGIN;
	list(&r, 4);
	free(str(&r));
	info->objspec = str(&r);
	info->rcmd = str(&r);
	paras(&r, &info->cp_list, &info->cp_count);
	return done(&r, &d_TERCMD_INFO, info);
}

/* ---- stream 3 ---- */
/* CATTRDATA by the attribute's index (DshGetCaAttrIdIndex); a pod's maps are TPACT_CONTENTMAP / _SLOTMAP */
static void *ca_data(rd_t *r, int x, int pod)
{
	int i, n;
	if (x == 0 || x == 1 || x == 6 || x == 10) return str(r);
	if (x == 5 && pod) {
		TPACT_CONTENTMAP *c = calloc(1, sizeof *c);
		texts(r, &c->slotid, &c->count);
		return c;
	}
	if (x == 5) {
		TCACT_CONTENT *c = calloc(1, sizeof *c);
		n = list(r, -1);
		for (i = 0; i < n && !r->bad; i++) {
			int32_t k = c->count;
			list(r, 2);
			pushp(&c->lotid, &k, str(r));
			pushp(&c->substid, &c->count, str(r));
		}
		return c;
	}
	if (x == 7 && pod) {
		TPACT_SLOTMAP *s = calloc(1, sizeof *s);
		nums(r, &s->slotmap, &s->count);
		return s;
	}
	if (x == 7) {
		TCACT_SLOT_INFO *s = calloc(1, sizeof *s);
		nums(r, &s->slot_list, &s->count);
		return s;
	}
	if (x < 0) { skip(r, 0); return NULL; }
	return (void *)(intptr_t)num(r);
}

/* 0 for a carrier action (a name of the carrier action table), 1 for another (a pod action) */
API int DshGetS3F17ActionObjectIndex(const DshMessage *m)
{
	rd_t r = rd(m);
	char *act;
	int x;
	list(&r, 5);
	free(str(&r));
	act = str(&r);
	x = r.bad ? -1 : DshGetCaActionIndex(act) >= 0 ? 0 : 1;
	free(act);
	return x;
}

/* L,5 DATAID CARRIERACTION CARRIERID PTN L,n <L,2 CATTRID CATTRDATA> */
API int DshDecodeS3F17(const DshMessage *m, TCACT_INFO *info)
{
	int i, n;
	char *id;
	BEGIN;
	list(&r, 5);
	free(str(&r));
	info->caction = str(&r);
	info->action_index = DshGetCaActionIndex(info->caction);
	info->carspec = str(&r);
	info->ptn = num(&r);
	n = list(&r, -1);
	for (i = 0; i < n && !r.bad; i++) {
		TCACT_PARA *a = calloc(1, sizeof *a);
		pushp(&info->cp_list, &info->cp_count, a);
		list(&r, 2);
		a->attr_index = DshGetCaAttrIdIndex(id = str(&r));
		free(id);
		a->cattrdata = ca_data(&r, a->attr_index, 0);
	}
	return done(&r, &d_TCACT_INFO, info);
}

API int DshDecodeS3F17_Pod(const DshMessage *m, TPACT_INFO *info)
{
	int i, n;
	char *id;
	BEGIN;
	list(&r, 5);
	free(str(&r));
	info->action_index = DshGetCaActionIndex(id = str(&r));
	free(id);
	info->podid = str(&r);
	info->ptn = num(&r);
	n = list(&r, -1);
	for (i = 0; i < n && !r.bad; i++) {
		TPACT_PARA *a = calloc(1, sizeof *a);
		pushp(&info->attr_list, &info->attr_count, a);
		list(&r, 2);
		a->attr_index = DshGetCaAttrIdIndex(id = str(&r));
		free(id);
		a->attrdata = ca_data(&r, a->attr_index, 1);
	}
	return done(&r, &d_TPACT_INFO, info);
}

API int DshDecodeS3F23(const DshMessage *m, TPORTG_INFO *info)
{
	BEGIN;
	list(&r, 3);
	info->portgrpaction = str(&r);
	info->portgrpname = str(&r);
	paras(&r, &info->pn_list, &info->pn_count);
	return done(&r, &d_TPORTG_INFO, info);
}

API int DshDecodeS3F25(const DshMessage *m, TPORT_INFO *info)
{
	BEGIN;
	list(&r, 3);
	info->portaction = str(&r);
	info->ptn = num(&r);
	paras(&r, &info->pn_list, &info->pn_count);
	return done(&r, &d_TPORT_INFO, info);
}

API int DshDecodeS3F27(const DshMessage *m, TACCESS_INFO *info)
{
	BEGIN;
	list(&r, 2);
	info->accessmode = num(&r);
	nums(&r, &info->port_list, &info->port_count);
	return done(&r, &d_TACCESS_INFO, info);
}

/* L,n <L,2 ATTRID ATTRDATA> of a reticle transfer job */
static void rtc_attr_list(rd_t *r, void **arr, int32_t *count)
{
	int i, x, n = list(r, -1);
	for (i = 0; i < n && !r->bad; i++) {
		TRTC_ATTR_INFO *a = calloc(1, sizeof *a);
		pushp(arr, count, a);
		list(r, 2);
		a->attrid = str(r);
		x = a->attr_index = name_index(rtc_attrs, 10, a->attrid);
		if (x == 0 || x == 1 || x == 6) a->attrdata = str(r);
		else if (x == 5) {
			TPACT_CONTENTMAP *c = calloc(1, sizeof *c);
			texts(r, &c->slotid, &c->count);
			a->attrdata = c;
		} else if (x == 8) {
			TPACT_SLOTMAP *s = calloc(1, sizeof *s);
			nums(r, &s->slotmap, &s->count);
			a->attrdata = s;
		} else if (x < 0)
			skip(r, 0);
		else
			a->attrdata = (void *)(intptr_t)num(r);
	}
}

/* L,7 JOBACTION PODID INPTN OUTPTN L,n <attr> L,r <L,3 RETICLEID RETREMOVEINSTR L,s <attr>> L,p <L,2 RETICLEID RETPLACEINSTR> */
API int DshDecodeS3F35(const DshMessage *m, TS3F35_INFO *info)
{
	int i, n;
	BEGIN;
	list(&r, 7);
	info->jobaction = str(&r);
	info->podid = str(&r);
	info->in_ptn = num(&r);
	info->out_ptn = num(&r);
	rtc_attr_list(&r, &info->attr_list, &info->attr_count);
	n = list(&r, -1);
	for (i = 0; i < n && !r.bad; i++) {
		TRTC_REMOVE_INST_INFO *x = calloc(1, sizeof *x);
		pushp(&info->remove_inst_list, &info->remove_inst_count, x);
		list(&r, 3);
		x->ret_id = str(&r);
		x->inst = str(&r);
		rtc_attr_list(&r, &x->attr_list, &x->attr_count);
	}
	n = list(&r, -1);
	for (i = 0; i < n && !r.bad; i++) {
		TRTC_PLACE_INST_INFO *x = calloc(1, sizeof *x);
		pushp(&info->place_inst_list, &info->place_inst_count, x);
		list(&r, 2);
		x->ret_id = str(&r);
		x->inst = str(&r);
	}
	return done(&r, &d_TS3F35_INFO, info);
}

/* ---- streams 5, 6 ---- */
API int DshDecodeS5F1(const DshMessage *m, TAL_S5F1_INFO *info)
{
	BEGIN;
	list(&r, 3);
	info->alcd = num(&r);
	info->alid = (uint32_t)num(&r);
	info->altx = str(&r);
	return done(&r, &d_TAL_S5F1_INFO, info);
}

static void trace_sv(rd_t *r, TTRACE_SV *s, int depth)
{
	int i;
	if (peek(r) != F_L) { s->sv = val(r, &s->format, &s->asize); return; }
	s->format = F_L;
	s->asize = list(r, -1);
	s->sv = slots(s->asize, sizeof(void *));
	if (depth > 8) r->bad = 1;
	for (i = 0; i < s->asize && !r->bad; i++) {
		TTRACE_SV *e = calloc(1, sizeof *e);
		((void **)s->sv)[i] = e;
		trace_sv(r, e, depth + 1);
	}
}

API int DshDecodeS6F1(const DshMessage *m, TTRACE_DATA *info)
{
	int i, n;
	BEGIN;
	list(&r, 4);
	info->trid = str(&r);
	info->smpln = num(&r);
	info->stime = str(&r);
	n = list(&r, -1);
	for (i = 0; i < n && !r.bad; i++) {
		TTRACE_SV *s = calloc(1, sizeof *s);
		pushp(&info->sv_list, &info->count, s);
		trace_sv(&r, s, 0);
	}
	return done(&r, &d_TTRACE_DATA, info);
}

/* ---- stream 7 ---- */
API int DshDecodeS7F1(const DshMessage *m, TPPINQ_INFO *info)
{
	BEGIN;
	list(&r, 2);
	info->ppid = str(&r);
	info->length = (uint32_t)num(&r);
	return done(&r, &d_TPPINQ_INFO, info);
}

API int DshDecodeS7F3(const DshMessage *m, TPP_INFO *info)
{
	BEGIN;
	list(&r, 2);
	info->ppid = str(&r);
	info->ppbody = body(&r);
	return done(&r, &d_TPP_INFO, info);
}

/* a message of one PPID, into the caller's buffer of size bytes */
static int ppid_only(const DshMessage *m, char *out, int size)
{
	rd_t r = rd(m);
	char *s = str(&r);
	if (!r.bad && out && size > 0) snprintf(out, (size_t)size, "%s", s);
	free(s);
	return r.bad || !out || size <= 0 ? -1 : 0;
}

API int DshDecodeS7F5(const DshMessage *m, char *ppid, int size) { return ppid_only(m, ppid, size); }
API int DshDecodeS7F25(const DshMessage *m, char *ppid, int size) { return ppid_only(m, ppid, size); }

/* L,4 PPID MDLN SOFTREV L,c <L,2 CCODE L,p PPARM> */
API int DshDecodeS7F23(const DshMessage *m, TFPP_INFO *info)
{
	int i, j, n, k;
	BEGIN;
	list(&r, 4);
	info->ppid = str(&r);
	info->mdln = str(&r);
	info->softrev = str(&r);
	n = list(&r, -1);
	for (i = 0; i < n && !r.bad; i++) {
		TFPP_CCODE *c = calloc(1, sizeof *c);
		pushp(&info->ccode_list, &info->ccode_count, c);
		list(&r, 2);
		c->ccode = val(&r, &c->ccode_fmt, &c->ccode_size);
		c->max_ccode_size = c->ccode_size;
		k = list(&r, -1);
		for (j = 0; j < k && !r.bad; j++) {
			TFPP_PPARA *p = calloc(1, sizeof *p);
			pushp(&c->ppara_list, &c->ppara_count, p);
			p->ppara = val(&r, &p->ppara_fmt, &p->ppara_size);
			p->max_ppara_size = p->ppara_size;
		}
	}
	return done(&r, &d_TFPP_INFO, info);
}

/* L,2 PPID L,n <L,3 ACKC7A SEQNUM ERRW7> */
API int DshDecodeS7F27(const DshMessage *m, TPP_PVS_LIST *info)
{
	int i, n;
	BEGIN;
	list(&r, 2);
	info->ppid = str(&r);
	n = list(&r, -1);
	for (i = 0; i < n && !r.bad; i++) {
		int32_t k = info->err_count;
		list(&r, 3);
		pushi(&info->ackc7a_list, &k, num(&r));
		k = info->err_count;
		pushi(&info->seqnum_list, &k, num(&r));
		pushp(&info->errw7_list, &info->err_count, str(&r));
	}
	return done(&r, &d_TPP_PVS_LIST, info);
}

/* ---- stream 10: L,2 TID TEXT into the caller's buffer (the library's holds 0x10000 bytes) ---- */
static int term(const DshMessage *m, int32_t *tid, char *text)
{
	rd_t r = rd(m);
	char *s;
	list(&r, 2);
	*tid = num(&r);
	s = str(&r);
	if (!r.bad && text) snprintf(text, 0x10000, "%s", s);
	free(s);
	return r.bad ? -1 : 0;
}

API int DshDecodeS10F1(const DshMessage *m, int32_t *tid, char *text) { return term(m, tid, text); }
API int DshDecodeS10F3(const DshMessage *m, int32_t *tid, char *text) { return term(m, tid, text); }

API int DshDecodeS10F5(const DshMessage *m, TTERMTEXT_INFO *info)
{
	BEGIN;
	list(&r, 2);
	info->tid = num(&r);
	texts(&r, &info->text_list, &info->count);
	return done(&r, &d_TTERMTEXT_INFO, info);
}

/* ---- stream 14 ---- */
/* a control job attribute by its index (cj_attrs): see DshPutCjAttrInfo */
static void *cj_data(rd_t *r, int x)
{
	int i, n;
	TVOID_LIST *v;
	switch (x) {
	case 0: case 3: return str(r);
	case 1: case 2: {
		TCJ_TEXT_INFO *t = calloc(1, sizeof *t);
		texts(r, &t->text_list, &t->text_count);
		return t;
	}
	case 6: {
		TPAUSE_EVENT *p = calloc(1, sizeof *p);
		nums(r, &p->ceid_list, &p->ce_count);
		return p;
	}
	case 9: {
		TPRJ_STATE_LIST *l = calloc(1, sizeof *l);
		n = list(r, -1);
		for (i = 0; i < n && !r->bad; i++) {
			int32_t k = l->prj_count;
			list(r, 2);
			pushp(&l->prj_list, &k, str(r));
			pushi(&l->state_list, &l->prj_count, num(r));
		}
		return l;
	}
	case 4: case 5: case 7: break;
	case -1: skip(r, 0); return NULL;
	default: return (void *)(intptr_t)num(r);
	}
	v = calloc(1, sizeof *v);
	n = list(r, -1);
	for (i = 0; i < n && !r->bad; i++) {
		if (x == 4) {	/* MtrlOutByStatus: L,2 STATUS L,2 <CARRIERID L,s SLOTID> */
			TMTRL_OUT_STAT *s = calloc(1, sizeof *s);
			pushp(&v->void_list, &v->void_count, s);
			list(r, 2);
			s->mtrl_status = num(r);
			list(r, 2);
			s->carid = str(r);
			nums(r, &s->slot_list, &s->slot_count);
		} else if (x == 5) {	/* MtrlOutSpec: L,2 <L,2 CARRIERID L,s SLOTID> <the same for the destination> */
			TMTRL_OUT_SPEC *s = calloc(1, sizeof *s);
			pushp(&v->void_list, &v->void_count, s);
			list(r, 2);
			list(r, 2);
			s->src_carid = str(r);
			nums(r, &s->src_slot_list, &s->src_slot_count);
			list(r, 2);
			s->dst_carid = str(r);
			nums(r, &s->dst_slot_list, &s->dst_slot_count);
		} else {	/* ProcessingCtrlSpec: L,3 PRJOBID L,c <L,2 name value> L,o <L,2 status value> */
			TCTRL_SPEC *c = calloc(1, sizeof *c);
			int j, k;
			pushp(&v->void_list, &v->void_count, c);
			list(r, 3);
			c->prjobid = str(r);
			paras(r, &c->ctrl_rule_list, &c->ctrl_rule_count);
			k = list(r, -1);
			for (j = 0; j < k && !r->bad; j++) {
				TOUT_RULE *o = calloc(1, sizeof *o);
				pushp(&c->out_rule_list, &c->out_rule_count, o);
				list(r, 2);
				o->status = num(r);
				o->value = val(r, &o->fmt, &o->asize);
			}
		}
	}
	return v;
}

/* S14F9: L,3 OBJSPEC OBJTYPE L,a <L,2 ATTRID ATTRDATA>; S14F11: L,2 OBJSPEC L,a <...>. objid: the ObjID attribute, else OBJSPEC */
API int DshDecodeObject(const DshMessage *m, TOBJ_INFO *info)
{
	int i, n;
	BEGIN;
	list(&r, m->function == 11 ? 2 : 3);
	info->objspec = str(&r);
	if (m->function != 11) info->objtype = str(&r);
	n = list(&r, -1);
	for (i = 0; i < n && !r.bad; i++) {
		TOBJ_ATTR_INFO *a = calloc(1, sizeof *a);
		pushp(&info->attr_list, &info->attr_count, a);
		list(&r, 2);
		a->attrid = str(&r);
		a->attr_index = name_index(cj_attrs, 11, a->attrid);
		a->attrdata = cj_data(&r, a->attr_index);
		if (a->attr_index == 0 && !info->objid) info->objid = S(a->attrdata);
	}
	if (!info->objid) info->objid = S(info->objspec);
	return done(&r, &d_TOBJ_INFO, info);
}

/* L,5 DATAID OPID OBJSPEC SVCNAME L,n <L,2 SPNAME SPVAL> */
API int DshDecodeS14F19(const DshMessage *m, TS14F19_INFO *info)
{
	BEGIN;
	list(&r, 5);
	free(str(&r));
	info->opid = (uint32_t)num(&r);
	info->objspec = str(&r);
	info->svcname = str(&r);
	paras(&r, &info->sp_list, &info->sp_count);
	return done(&r, &d_TS14F19_INFO, info);
}

/* the same message as a reticle action: SPVAL a text (sp_index 0), a number (1) or a list (5, not kept) */
API int DshDecodeS14F19_Rtc(const DshMessage *m, TRACT_INFO *info)
{
	int i, n, f;
	BEGIN;
	list(&r, 5);
	free(str(&r));
	info->opid = num(&r);
	info->objspec = str(&r);
	info->action = str(&r);
	info->action_index = -1;
	n = list(&r, -1);
	for (i = 0; i < n && !r.bad; i++) {
		TRACT_PARA *p = calloc(1, sizeof *p);
		pushp(&info->sp_list, &info->sp_count, p);
		list(&r, 2);
		p->sp_name = str(&r);
		f = peek(&r);
		if (f == F_L) { p->sp_index = 5; skip(&r, 0); }
		else if (f == F_A || f == F_J) p->sp_val = str(&r);
		else { p->sp_index = 1; p->sp_val = (void *)(intptr_t)num(&r); }
	}
	return done(&r, &d_TRACT_INFO, info);
}

/* ---- stream 15 ---- */
API int DshDecodeS15F3(const DshMessage *m, TRCP_ACT_INFO *info)
{
	BEGIN;
	list(&r, 2);
	info->rmnsspec = str(&r);
	info->rmnscmd = num(&r);
	return done(&r, &d_TRCP_ACT_INFO, info);
}

API int DshDecodeS15F5(const DshMessage *m, TRCP_RENAME_INFO *info)
{
	BEGIN;
	list(&r, 2);
	info->rmnsspec = str(&r);
	info->rmnewns = str(&r);
	return done(&r, &d_TRCP_RENAME_INFO, info);
}

/* L,5 DATAID RCPUPDT RCPSPEC L,m <L,2 RCPATTRID RCPATTRDATA> RCPBODY */
API int DshDecodeS15F13(const DshMessage *m, TRCP_INFO *info, int32_t *updt)
{
	int32_t u;
	BEGIN;
	list(&r, 5);
	free(str(&r));
	u = num(&r);
	info->rcpspec = str(&r);
	paras(&r, &info->para_list, &info->para_count);
	info->rcpbody = body(&r);
	if (!r.bad) *updt = u;
	return done(&r, &d_TRCP_INFO, info);
}

API int DshDecodeS15F17(const DshMessage *m, TRCP_RETRIEVE_INFO *info)
{
	BEGIN;
	list(&r, 2);
	info->rcpspec = str(&r);
	info->seccode = num(&r);
	return done(&r, &d_TRCP_RETRIEVE_INFO, info);
}

/* ---- stream 16 ---- */
/* PRJOBID MF L,n <L,2 CARRIERID L,j SLOTID> (or L,n MID) L,3 <PRRECIPEMETHOD RCPSPEC L,m <L,2 RCPPARNM RCPPARVAL>> PRPROCESSSTART L,p PRPAUSEEVENT */
static void prj(rd_t *r, TPRJ_INFO *p)
{
	int i, j, n, k;
	TRCP_INFO *rcp;
	p->prjobid = str(r);
	p->mf = num(r);
	n = list(r, -1);
	for (i = 0; i < n && !r->bad; i++) {
		TCAR_INFO *c;
		if (peek(r) != F_L) { pushp(&p->mid_list, &p->m_count, str(r)); continue; }
		c = calloc(1, sizeof *c);
		pushp(&p->car_list, &p->car_count, c);
		list(r, 2);
		c->carid = str(r);
		k = list(r, -1);
		for (j = 0; j < k && !r->bad; j++) {
			TSLOT_INFO *s = calloc(1, sizeof *s);
			pushp(&c->slot_list, &c->slot_count, s);
			s->slotid = num(r);
		}
	}
	list(r, 3);
	p->prrecipemethod = num(r);
	p->rcp = rcp = calloc(1, sizeof *rcp);
	rcp->rcpspec = str(r);
	paras(r, &rcp->para_list, &rcp->para_count);
	p->prprocessstart = num(r);
	nums(r, &p->ceid_list, &p->ceid_count);
}

API int DshDecodeS16F5(const DshMessage *m, TPRJ_CMD_INFO *info)
{
	BEGIN;
	list(&r, 4);
	free(str(&r));
	info->prjobid = str(&r);
	info->cmd = str(&r);
	paras(&r, &info->cp_list, &info->cp_count);
	return done(&r, &d_TPRJ_CMD_INFO, info);
}

API int DshDecodeS16F11(const DshMessage *m, TPRJ_INFO *info)
{
	BEGIN;
	list(&r, 7);
	free(str(&r));
	prj(&r, info);
	return done(&r, &d_TPRJ_INFO, info);
}

API int DshDecodeS16F15(const DshMessage *m, TPRJ_LIST *info)
{
	int i, n;
	BEGIN;
	list(&r, 2);
	free(str(&r));
	n = list(&r, -1);
	for (i = 0; i < n && !r.bad; i++) {
		TPRJ_INFO *p = calloc(1, sizeof *p);
		pushp(&info->prj_list, &info->prj_count, p);
		list(&r, 6);
		prj(&r, p);
	}
	return done(&r, &d_TPRJ_LIST, info);
}

API int DshDecodeS16F17(const DshMessage *m, TPRJ_DEQ_INFO *info)
{
	BEGIN;
	texts(&r, &info->prj_list, &info->prj_count);
	return done(&r, &d_TPRJ_DEQ_INFO, info);
}

/* L,3 CTLJOBID CTLJOBCMD L,2 <CPNAME CPVAL> (or L,0) */
API int DshDecodeS16F27(const DshMessage *m, TCJ_CMD_INFO *info)
{
	int n;
	BEGIN;
	list(&r, 3);
	info->ctljobid = str(&r);
	info->cmd = num(&r);
	if ((n = list(&r, -1)) == 2) {
		info->cp_count = 1;
		info->cpname = str(&r);
		info->cpval = val(&r, &info->cpval_fmt, &info->cpval_size);
	} else if (n)
		r.bad = 1;
	return done(&r, &d_TCJ_CMD_INFO, info);
}
