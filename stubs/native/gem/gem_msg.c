/*
 * Stand-in for the native GEM engine dshgemlib64.dll: messages - the buffers it hands out,
 * replies the program builds and sends (accepted and logged), primary messages sent as built,
 * the event report body of S6F11, the transaction ids, backup checks and small helpers.
 * See gem.h.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <dirent.h>
#include <time.h>
#include <sys/stat.h>
#include <sys/time.h>
#include "gem.h"

#define TRIDS 256

/* ---- message buffers the stand-in allocated (DshFreeMsg frees only these) ---- */
static vec_t owned;

static void *own(size_t n)
{
	void *p = calloc(n ? n : 1, 1);
	lock();
	vec_add(&owned, p);
	unlock();
	return p;
}

static int disown(void *p)
{
	int i, r = 0;
	lock();
	for (i = 0; p && i < owned.n; i++)
		if (owned.p[i] == p) { vec_del(&owned, i); r = 1; break; }
	unlock();
	return r;
}

void *msg_buffer(size_t n) { return own(n); }

API void DshFreeMsg(DshMessage *m)
{
	if (m && disown(m->buffer)) {
		free(m->buffer);
		m->buffer = NULL;
		m->length = m->bufsize = 0;
	}
}

API void DshSetupMsgForSend(DshMessage *m, int s, int f, int wbit, const void *buff, int len)
{
	(void)buff;
	m->stream = s;
	m->function = f;
	m->wbit = wbit;
	m->length = 0;
	m->bufsize = len;
	m->buffer = own((size_t)len);
}

static char *body(const DshMessage *m, char *out, size_t n)
{
	return sx_text(m->buffer, m->length, out, n);
}

/* ---- replies to received primaries ---- */
static void later_rsp(int eqid, cb_rsp_t cb, const DshMessage *m)
{
	DshMessage *c;
	if (!cb) return;
	c = malloc(sizeof *c);
	*c = *m;
	later_msg(eqid, cb, c);
}

API int DshResponseSxFy(int eqid, uint32_t trid, DshMessage *m, cb_rsp_t cb)
{
	char t[8192];
	if (!eq_get(eqid)) return -1;
	slog(eqid, "S%dF%d reply trid=%u %s", m->stream, m->function, trid, body(m, t, sizeof t));
	later_rsp(eqid, cb, m);
	return 0;
}

API int GemSendResponse(int eqid, DshMessage *m, const void *buff, uint32_t trid, cb_ptr_t cb, uintptr_t upara)
{
	char t[8192];
	DshMessage *c;
	(void)buff;
	if (!eq_get(eqid)) return -1;
	slog(eqid, "S%dF%d reply trid=%u %s", m->stream, m->function, trid, body(m, t, sizeof t));
	if (cb) {
		c = malloc(sizeof *c);
		*c = *m;
		later_ptr(eqid, cb, c, upara);
	}
	return 0;
}

/* replies are sent at once: no transaction is ever busy */
API int D_CheckTridBusy(uint32_t trid) { (void)trid; return 0; }
API void D_set_fpt_flag(int flag) { slog(-1, "D_set_fpt_flag %d", flag); }
API void D_SetDebugMode(int mode) { slog(-1, "D_SetDebugMode %d", mode); }

API int D_GetDebugInfo(int kind, int *value)
{
	int i, busy = 0;
	if (kind != 1) return -1;
	lock();
	for (i = 0; i < MAX_EQ; i++) busy += g_eq[i].pending;
	unlock();
	*value = TRIDS - busy;
	return 0;
}

/* ---- a primary message as the program built it: the peer answers with an empty reply ---- */
API int GemSendPrimary(int eqid, const DshMessage *s, void *rmsg, cb_ptr_t cb, uintptr_t upara)
{
	char t[8192];
	eq_t *e = eq_get(eqid);
	DshMessage r;
	if (!e || e->comm != 5) {
		slog(eqid, "S%dF%d %s not sent: %s", s->stream, s->function, body(s, t, sizeof t), e ? "not communicating" : "equipment not set up");
		return -1;
	}
	slog(eqid, "S%dF%d W=%d %s -> %s", s->stream, s->function, s->wbit, body(s, t, sizeof t), s->wbit ? "empty reply" : "no reply");
	memset(&r, 0, sizeof r);
	if (s->wbit) {
		r.stream = s->stream;
		r.function = s->function + 1;
		r.buffer = own(1);
	}
	if (cb) {
		DshMessage *c = NULL;
		if (s->wbit) { c = malloc(sizeof *c); *c = r; }
		if (rmsg) *(void **)rmsg = NULL;
		later_ptr(eqid, cb, c, upara);
	} else if (rmsg)
		*(DshMessage *)rmsg = r;
	return 0;
}

/* ---- S6F11 event report body ---- */
static int enc_var(sx_t *w, eq_t *e, uint32_t vid, int depth)
{
	var_t *v = var_live(e, var_find(e, vid, 'V'));
	int i;
	if (!v || depth > 8) return sx_put(w, F_L, NULL, 0);
	if (v->fmt != F_L) return sx_put(w, v->fmt, v->val, v->asize);
	if (sx_put(w, F_L, NULL, v->asize)) return -1;
	for (i = 0; i < v->asize; i++)
		if (enc_var(w, e, v->vids[i], depth + 1)) return -1;
	return 0;
}

API int DshEncodeS6F11(int eqid, uint32_t ceid, int dataid, DshMessage *m, void *buff, int buflen)
{
	eq_t *e = eq_get(eqid);
	sx_t w = { buff, 0, buflen };
	link_t *ce, *rp;
	int i, j, r;
	if (!e) return -1;
	lock();
	if (!(ce = link_find(&e->ces, ceid))) { unlock(); return -1; }
	r = sx_put(&w, F_L, NULL, 3) | sx_id(&w, 10, (uint32_t)dataid) | sx_id(&w, 9, ceid) | sx_put(&w, F_L, NULL, ce->n);
	for (i = 0; i < ce->n && !r; i++) {
		rp = link_find(&e->rps, ce->ids[i]);
		r = sx_put(&w, F_L, NULL, 2) | sx_id(&w, 8, ce->ids[i]) | sx_put(&w, F_L, NULL, rp ? rp->n : 0);
		for (j = 0; rp && j < rp->n && !r; j++) r = enc_var(&w, e, rp->ids[j], 0);
	}
	unlock();
	m->stream = 6;
	m->function = 11;
	m->wbit = 1;
	m->buffer = buff;
	m->length = w.len;
	m->bufsize = buflen;
	return r ? -1 : 0;
}

static int get_uint(const unsigned char **p, const unsigned char *end, uint32_t *x)
{
	int fmt, n, u;
	const unsigned char *d;
	unsigned char h[8] = { 0 };
	if (sx_get(p, end, &fmt, &n, &d) || fmt == F_L) return -1;
	u = unit_size(fmt);
	if (n < 1 || u > 8) { *x = 0; return 0; }
	sx_host(fmt, d, 1, h);
	*x = u == 1 ? h[0] : u == 2 ? *(uint16_t *)h : *(uint32_t *)h;
	return 0;
}

static int dec_val(const unsigned char **p, const unsigned char *end, TV_CONTENT *c, eq_t *e, uint32_t vid, int depth)
{
	const unsigned char *d;
	int fmt, n, i;
	var_t *v = var_find(e, vid, 'V');
	if (depth > 8 || sx_get(p, end, &fmt, &n, &d)) return -1;
	c->vid = vid;
	c->format = fmt;
	c->asize = n;
	if (fmt == F_L) {
		void **a = slots(n, sizeof(void *));
		c->dptr = a;
		for (i = 0; i < n; i++) {
			a[i] = calloc(1, sizeof(TV_CONTENT));
			if (dec_val(p, end, a[i], e, v && v->fmt == F_L && i < v->asize ? v->vids[i] : 0, depth + 1)) return -1;
		}
	} else {
		c->dptr = calloc((size_t)vbytes(fmt, n) + 1, 1);
		sx_host(fmt, d, n, c->dptr);
	}
	return 0;
}

API int DshDecodeS6F11(int eqid, const DshMessage *m, TCE_CONTENT *info)
{
	eq_t *e = eq_get(eqid);
	const unsigned char *p = m->buffer, *end = p + m->length, *d;
	int fmt, n, i, j, r = -1;
	memset(info, 0, sizeof *info);
	if (!e || !p) return -1;
	lock();
	if (sx_get(&p, end, &fmt, &n, &d) || fmt != F_L || n != 3 || get_uint(&p, end, &info->dataid)
		|| get_uint(&p, end, &info->ceid) || sx_get(&p, end, &fmt, &n, &d) || fmt != F_L)
		goto out;
	info->rp_list = slots(n, sizeof(void *));
	for (i = 0; i < n; i++) {
		TRP_CONTENT *rc = calloc(1, sizeof *rc);
		link_t *rp;
		int cnt;
		((void **)info->rp_list)[info->rp_count++] = rc;
		if (sx_get(&p, end, &fmt, &cnt, &d) || fmt != F_L || cnt != 2 || get_uint(&p, end, &rc->rpid)
			|| sx_get(&p, end, &fmt, &cnt, &d) || fmt != F_L)
			goto out;
		rp = link_find(&e->rps, rc->rpid);
		rc->v_list = slots(cnt, sizeof(void *));
		for (j = 0; j < cnt; j++) {
			TV_CONTENT *c = calloc(1, sizeof *c);
			((void **)rc->v_list)[rc->v_count++] = c;
			if (dec_val(&p, end, c, e, rp && j < rp->n ? rp->ids[j] : 0, 0)) goto out;
		}
	}
	r = 0;
out:
	unlock();
	return r;
}

/* ---- replies built from the program's structs: a list of the struct's fields ---- */
static int enc_struct(sx_t *w, const sd_t *d, const void *p, int depth);

static int enc_field(sx_t *w, const fd_t *f, const void *p, int depth)
{
	const void *v = *(void *const *)((const char *)p + f->off);
	int32_t x = *(const int32_t *)((const char *)p + f->off);
	int i, n = f->cnt >= 0 ? *(const int32_t *)((const char *)p + f->cnt) : 0, r = 0;
	switch (f->kind) {
	case 'i': return sx_put(w, F_I4, &x, 1);
	case 'u': return sx_put(w, F_U4, &x, 1);
	case 's': return sx_str(w, v);
	case 'e': return enc_struct(w, f->sub, (const char *)p + f->off, depth + 1);
	case 'r': return v ? enc_struct(w, f->sub, v, depth + 1) : sx_put(w, F_L, NULL, 0);
	case 'v':
		n = *(const int32_t *)((const char *)p + f->size);
		x = *(const int32_t *)((const char *)p + f->fmt);
		if (x == F_L) return sx_put(w, F_L, NULL, 0);
		return sx_put(w, x, v, v ? n : 0);
	case 'a':
		if (f->ek == 'I') return sx_put(w, F_I4, v, v ? n : 0);
		r = sx_put(w, F_L, NULL, v ? n : 0);
		for (i = 0; v && i < n && !r; i++) r = sx_str(w, ((char *const *)v)[i]);
		return r;
	case 'p':
		r = sx_put(w, F_L, NULL, v ? n : 0);
		for (i = 0; v && i < n && !r; i++) r = enc_struct(w, f->sub, ((void *const *)v)[i], depth + 1);
		return r;
	}
	return sx_put(w, F_L, NULL, 0);
}

static int enc_struct(sx_t *w, const sd_t *d, const void *p, int depth)
{
	int i, r;
	if (!p || depth > 8) return sx_put(w, F_L, NULL, 0);
	r = sx_put(w, F_L, NULL, d->n);
	for (i = 0; i < d->n && !r; i++) r = enc_field(w, &d->f[i], p, depth);
	return r;
}

/* into the message's own buffer (DshSetupMsgForSend) */
API int DshEncodeFpp(DshMessage *m, const TFPP_INFO *info)
{
	sx_t w = { m->buffer, m->length, m->bufsize };
	if (!m->buffer || enc_struct(&w, &d_TFPP_INFO, info, 0)) return -1;
	m->length = w.len;
	return 0;
}

static int make(DshMessage *m, int s, int f, const sd_t *d, const void *info, int ack)
{
	sx_t w;
	char t[4096];
	DshFreeMsg(m);
	w.cap = 65536;
	w.buf = own((size_t)w.cap);
	w.len = 0;
	if (d) enc_struct(&w, d, info, 0); else sx_put(&w, F_B, &ack, 1);
	m->stream = s;
	m->function = f;
	m->wbit = 0;
	m->buffer = w.buf;
	m->length = w.len;
	m->bufsize = w.cap;
	if (d) slog(-1, "S%dF%d reply built %s", s, f, sd_str(d, info, t, sizeof t));
	return 0;
}

#define MAKE1(N, s, f, T) API int N(const T *e, DshMessage *m, void *b, int n) { (void)b; (void)n; return make(m, s, f, &d_##T, e, 0); }
#define MAKE2(N, s, f, P, T) API int N(const P *p, const T *e, DshMessage *m, void *b, int n) { (void)p; (void)b; (void)n; return make(m, s, f, &d_##T, e, 0); }
#define MAKEB(N, s, f, A) API int N(A ack, DshMessage *m, void *b, int n) { (void)b; (void)n; return make(m, s, f, NULL, NULL, ack); }
MAKE2(DshMakeS14F9Response, 14, 10, TOBJ_INFO, TOBJ_ERR_INFO)
MAKE2(DshMakeS14F11Response, 14, 12, TOBJ_INFO, TOBJ_ERR_INFO)
MAKE1(DshMakeS14F19Response, 14, 20, TS14F20_ERR_INFO)
MAKE1(DshMakeS14F19_RtcResponse, 14, 20, TRACT_ERR_INFO)
MAKEB(DshMakeS14F21Response, 14, 22, int)
MAKE2(DshMakeS15F13Response, 15, 14, TRCP_INFO, TRCP_ERR_INFO)
MAKE1(DshMakeS15F13ResponseExt, 15, 14, TRCP_ERR_INFO)
MAKE1(DshMakeS15F17ResponseExt, 15, 18, TRCP_S15F18_INFO)
MAKE2(DshMakeS15F3Response, 15, 4, TRCP_ACT_INFO, TRCP_ERR_INFO)
MAKE1(DshMakeS15F3ResponseExt, 15, 4, TRCP_ERR_INFO)
MAKE2(DshMakeS15F5Response, 15, 6, TRCP_RENAME_INFO, TRCP_ERR_INFO)
MAKE1(DshMakeS15F5ResponseExt, 15, 6, TRCP_ERR_INFO)
MAKE2(DshMakeS16F11Response, 16, 12, TPRJ_INFO, TPRJ_ERR_INFO)
MAKE1(DshMakeS16F11ResponseExt, 16, 12, TPRJ_ERR_INFO)
MAKE2(DshMakeS16F15Response, 16, 16, TPRJ_LIST, TPRJ_ERR_INFO)
MAKE1(DshMakeS16F15ResponseExt, 16, 16, TPRJ_ERR_INFO)
MAKE2(DshMakeS16F17Response, 16, 18, TPRJ_DEQ_INFO, TPRJ_DEQ_ERR_INFO)
MAKE1(DshMakeS16F17ResponseExt, 16, 18, TPRJ_DEQ_ERR_INFO)
MAKE1(DshMakeS16F17ResponseExt2, 16, 18, TPRJ_ERR_INFO)
MAKE2(DshMakeS16F27Response, 16, 28, TCJ_CMD_INFO, TCJ_CMD_ERR_INFO)
MAKE1(DshMakeS16F27ResponseExt, 16, 28, TCJ_CMD_ERR_INFO)
MAKE2(DshMakeS16F5Response, 16, 6, TPRJ_CMD_INFO, TPRJ_CMD_ERR_INFO)
MAKE1(DshMakeS16F5ResponseExt, 16, 6, TPRJ_CMD_ERR_INFO)
MAKEB(DshMakeS2F23Response, 2, 24, int)
MAKE1(DshMakeS2F41HResponse, 2, 42, TRCMD_HERR_INFO)
MAKE2(DshMakeS2F41Response, 2, 42, TRCMD_INFO, TRCMD_ERR_INFO)
MAKE2(DshMakeS2F43Response, 2, 44, TSPOOL_INFO, TSPOOL_ERR_INFO)
MAKE1(DshMakeS2F43ResponseExt, 2, 44, TSPOOL_ERR_INFO)
MAKE2(DshMakeS2F45Response, 2, 46, TLIMIT_LIST, TLIMIT_ERR_LIST)
MAKE1(DshMakeS2F45ResponseExt, 2, 46, TLIMIT_ERR_LIST)
MAKE2(DshMakeS2F49Response, 2, 50, TERCMD_INFO, TERCMD_ERR_INFO)
MAKE1(DshMakeS2F49ResponseH, 2, 50, TERCMD_HERR_INFO)
MAKE2(DshMakeS3F17Response, 3, 18, TCACT_INFO, TCACT_ERR_INFO)
MAKE1(DshMakeS3F17ResponseExt, 3, 18, TCACT_ERR_INFO)
MAKE2(DshMakeS3F17ResponsePod, 3, 18, TPACT_INFO, TCACT_ERR_INFO)
MAKE2(DshMakeS3F23Response, 3, 24, TPORTG_INFO, TCACT_ERR_INFO)
MAKE1(DshMakeS3F23ResponseExt, 3, 24, TCACT_ERR_INFO)
MAKE2(DshMakeS3F25Response, 3, 26, TPORT_INFO, TCACT_ERR_INFO)
MAKE1(DshMakeS3F25ResponseExt, 3, 26, TCACT_ERR_INFO)
MAKE2(DshMakeS3F27Response, 3, 28, TACCESS_INFO, TACCESS_ERR_INFO)
MAKE1(DshMakeS3F27ResponseExt, 3, 28, TACCESS_ERR_INFO)
MAKE1(DshMakeS3F35Response, 3, 36, TS3F36_ERR_INFO)
MAKEB(DshMakeS5F1Response, 5, 2, unsigned char)
MAKEB(DshMakeS6F11Response, 6, 12, unsigned char)
MAKEB(DshMakeS6F13Response, 6, 14, unsigned char)
MAKEB(DshMakeS6F1Response, 6, 2, unsigned char)
MAKEB(DshMakeS7F1Response, 7, 2, unsigned char)
MAKEB(DshMakeS7F3Response, 7, 4, unsigned char)

API int DshMakeS15F17Response(const TRCP_INFO *p, const TRCP_ERR_INFO *e, int sect, DshMessage *m, void *b, int n)
{
	(void)p; (void)sect; (void)b; (void)n;
	return make(m, 15, 18, &d_TRCP_ERR_INFO, e, 0);
}

API int DshMakeS7F23Response(int ackc7, const TFPP_INFO *info, DshMessage *m, void *b, int n)
{
	(void)info; (void)b; (void)n;
	return make(m, 7, 24, NULL, NULL, ackc7);
}

/* ---- backup checks: the files of the kind (name starting with it) in dir ---- */
static int ck_bkup(const char *kind, const char *dir, TBACKUP_INFO *info)
{
	char path[1024], f[2048], t[32];
	struct dirent *de;
	struct stat st;
	time_t newest = 0;
	DIR *d;
	memset(info, 0, sizeof *info);
	map_path(dir, path, sizeof path);
	if (!(d = opendir(path))) {
		info->file_name = S(path);
		return -1;
	}
	while ((de = readdir(d)) != NULL) {
		snprintf(f, sizeof f, "%s/%s", path, de->d_name);
		if (strncasecmp(de->d_name, kind, strlen(kind)) || stat(f, &st) || !S_ISREG(st.st_mode)) continue;
		info->rec_count++;
		if (st.st_mtime >= newest) {
			newest = st.st_mtime;
			free(info->file_name);
			info->file_name = S(f);
		}
	}
	closedir(d);
	info->generation = info->rec_count;
	if (newest) {
		strftime(t, sizeof t, "%Y/%m/%d %H:%M:%S", localtime(&newest));
		info->time_stamp = S(t);
	}
	return 0;
}

#define BKUP(X, k) API int DshCkBkup##X##Info(const char *dir, int up, TBACKUP_INFO *i) { (void)up; return ck_bkup(k, dir, i); }
BKUP(Ec, "ec") BKUP(Sv, "sv") BKUP(Dv, "dv") BKUP(Rp, "rp") BKUP(Ce, "ce") BKUP(Pp, "pp") BKUP(Rcp, "rcp")
BKUP(Car, "car") BKUP(Subst, "subst") BKUP(Prj, "prj") BKUP(Cj, "cj") BKUP(Fpp, "fpp") BKUP(Pod, "pod") BKUP(Rtc, "rtc")

/* ---- helpers ---- */
API int GemGetEqCommDevice(int eqid) { return eq_get(eqid) ? eqid : -1; }

static struct timeval t0[MAX_EQ];
API void DshStartPerformanceTimer(int eqid) { if (eqid >= 0 && eqid < MAX_EQ) gettimeofday(&t0[eqid], NULL); }

API float DshStopPerformanceTimer(int eqid)
{
	struct timeval t;
	if (eqid < 0 || eqid >= MAX_EQ) return 0;
	gettimeofday(&t, NULL);
	return (float)(t.tv_sec - t0[eqid].tv_sec) + (float)(t.tv_usec - t0[eqid].tv_usec) / 1e6f;
}

API void hex_dump(const char *title, const unsigned char *p, int n)
{
	char t[3 * 256 + 1];
	int i;
	t[0] = 0;
	for (i = 0; p && i < n && i < 256; i++) sprintf(t + 3 * i, " %02x", p[i]);
	slog(-1, "%s (%d bytes)%s", title ? title : "", n, t);
}

/* ---- S6F15 / S6F19: the peer reports from the stand-in's tables ---- */
static int reply_cb(int eqid, void *out, const void *r, size_t size, cb_ptr_t cb, uintptr_t upara)
{
	void *c;
	if (!cb) { if (out) memcpy(out, r, size); return 0; }
	c = malloc(size);
	memcpy(c, r, size);
	later_ptr(eqid, cb, c, upara);
	return 0;
}

API int GemSendS6F15(int eqid, uint32_t ceid, TCE_CONTENT *out, cb_ptr_t cb, uintptr_t upara)
{
	eq_t *e = eq_get(eqid);
	char t[8192];
	DshMessage m;
	TCE_CONTENT r;
	void *b;
	if (!e || e->comm != 5) {
		slog(eqid, "S6F15 ceid=%u not sent: %s", ceid, e ? "not communicating" : "equipment not set up");
		return -1;
	}
	b = malloc(65536);
	if (DshEncodeS6F11(eqid, ceid, 0, &m, b, 65536) || DshDecodeS6F11(eqid, &m, &r)) {
		free(b);
		slog(eqid, "S6F15 ceid=%u not sent: unknown event", ceid);
		return -1;
	}
	slog(eqid, "S6F15 ceid=%u -> S6F16 %s", ceid, body(&m, t, sizeof t));
	free(b);
	return reply_cb(eqid, out, &r, sizeof r, cb, upara);
}

API int GemSendS6F19(int eqid, uint32_t rpid, TRP_CONTENT *out, cb_ptr_t cb, uintptr_t upara)
{
	eq_t *e = eq_get(eqid);
	char t[8192];
	unsigned char b[65536];
	sx_t w = { b, 0, sizeof b };
	const unsigned char *p = b;
	TRP_CONTENT r;
	link_t *rp;
	int i;
	if (!e || e->comm != 5) {
		slog(eqid, "S6F19 rpid=%u not sent: %s", rpid, e ? "not communicating" : "equipment not set up");
		return -1;
	}
	lock();
	if (!(rp = link_find(&e->rps, rpid))) {
		unlock();
		slog(eqid, "S6F19 rpid=%u not sent: unknown report", rpid);
		return -1;
	}
	memset(&r, 0, sizeof r);
	r.rpid = rpid;
	for (i = 0; i < rp->n; i++) enc_var(&w, e, rp->ids[i], 0);
	r.v_list = slots(rp->n, sizeof(void *));
	for (i = 0; i < rp->n; i++) {
		TV_CONTENT *c = calloc(1, sizeof *c);
		((void **)r.v_list)[r.v_count++] = c;
		dec_val(&p, b + w.len, c, e, rp->ids[i], 0);
	}
	unlock();
	slog(eqid, "S6F19 rpid=%u -> S6F20 %s", rpid, sx_text(b, w.len, t, sizeof t));
	return reply_cb(eqid, out, &r, sizeof r, cb, upara);
}
