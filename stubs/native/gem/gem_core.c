/*
 * Stand-in for the native GEM engine dshgemlib64.dll: library and equipment setup, paths, the
 * stand-in's log, communication state, message registration, completion callbacks, serial
 * number, data formats, backup checks and transaction queries. See gem.h.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdarg.h>
#include <time.h>
#include <dirent.h>
#include <sys/stat.h>
#include <sys/time.h>
#include "gem.h"

eq_t g_eq[MAX_EQ];
int g_fmt[32];
pthread_mutex_t g_lock;
static pthread_once_t once = PTHREAD_ONCE_INIT;
static char log_file[1024];
static int log_size;
static void *log_handle;
static int log_wm, debug_flag, log_mode, log_life, mdln_free, leak_flag;

static void init(void)
{
	pthread_mutexattr_t a;
	pthread_mutexattr_init(&a);
	pthread_mutexattr_settype(&a, PTHREAD_MUTEX_RECURSIVE);
	pthread_mutex_init(&g_lock, &a);
}

void lock(void) { pthread_once(&once, init); pthread_mutex_lock(&g_lock); }
void unlock(void) { pthread_mutex_unlock(&g_lock); }

eq_t *eq_get(int eqid)
{
	if (eqid < 0 || eqid >= MAX_EQ || !g_eq[eqid].active)
		return NULL;
	return &g_eq[eqid];
}

/* "c:\a\b.txt" or "\a\b.txt" -> $DSHGEM_ROOT/a/b.txt; other paths only get '/' for '\' */
const char *map_path(const char *win, char *out, size_t n)
{
	const char *root = getenv("DSHGEM_ROOT");
	char *p;
	if (!win) win = "";
	if (win[0] && win[1] == ':')
		win += 2;
	if (win[0] == '\\' || win[0] == '/')
		snprintf(out, n, "%s%s", root ? root : "", win);
	else
		snprintf(out, n, "%s", win);
	for (p = out; *p; p++)
		if (*p == '\\') *p = '/';
	return out;
}

static void mkdirs(char *path)
{
	char *p;
	for (p = path + 1; *p; p++)
		if (*p == '/') { *p = 0; mkdir(path, 0777); *p = '/'; }
}

void slog(int eqid, const char *fmt, ...)
{
	char path[1024], line[8192];
	struct timeval tv;
	struct tm tm;
	va_list ap;
	FILE *f;
	gettimeofday(&tv, NULL);
	localtime_r(&tv.tv_sec, &tm);
	va_start(ap, fmt);
	vsnprintf(line, sizeof line, fmt, ap);
	va_end(ap);
	lock();
	if (log_file[0])
		snprintf(path, sizeof path, "%s", log_file);
	else
		map_path("\\dshgem_standin.log", path, sizeof path);
	mkdirs(path);
	if ((f = fopen(path, "a")) != NULL) {
		fprintf(f, "%02d:%02d:%02d.%03d EQ%d %s\n", tm.tm_hour, tm.tm_min, tm.tm_sec,
			(int)(tv.tv_usec / 1000), eqid, line);
		fclose(f);
	}
	unlock();
}

/* ---- completion callbacks: a FIFO served by one thread of the stand-in, which ends when the
   queue is empty (a thread Mono attached for a callback must not outlive the program) ---- */
typedef struct job { struct job *next; int kind, eqid; void *cb; void *info; uint32_t id; uintptr_t upara; } job_t;
static job_t *q_head, *q_tail;
static pthread_mutex_t q_mx = PTHREAD_MUTEX_INITIALIZER;
static int q_started;

static void *worker(void *arg)
{
	(void)arg;
	for (;;) {
		job_t *j;
		pthread_mutex_lock(&q_mx);
		if (!q_head) {
			q_started = 0;
			pthread_mutex_unlock(&q_mx);
			return NULL;
		}
		j = q_head;
		q_head = j->next;
		if (!q_head) q_tail = NULL;
		pthread_mutex_unlock(&q_mx);
		if (j->kind == 0) ((cb_def_t)j->cb)(j->eqid, 0, j->upara);
		else if (j->kind == 1) ((cb_id_t)j->cb)(j->eqid, 0, j->id, j->upara);
		else if (j->kind == 2) ((cb_ptr_t)j->cb)(j->eqid, 0, j->info, j->upara);
		else ((cb_rsp_t)j->cb)(j->eqid, j->info);
		free(j->info);
		lock();
		if (j->eqid >= 0 && j->eqid < MAX_EQ && g_eq[j->eqid].pending > 0)
			g_eq[j->eqid].pending--;
		unlock();
		free(j);
	}
	return NULL;
}

static void later(int kind, int eqid, void *cb, void *info, uint32_t id, uintptr_t upara)
{
	job_t *j = calloc(1, sizeof *j);
	pthread_t t;
	j->kind = kind; j->eqid = eqid; j->cb = cb; j->info = info; j->id = id; j->upara = upara;
	lock();
	if (eqid >= 0 && eqid < MAX_EQ)
		g_eq[eqid].pending++;
	unlock();
	pthread_mutex_lock(&q_mx);
	if (!q_started) {
		q_started = 1;
		pthread_create(&t, NULL, worker, NULL);
		pthread_detach(t);
	}
	if (q_tail) q_tail->next = j; else q_head = j;
	q_tail = j;
	pthread_mutex_unlock(&q_mx);
}

void later_def(int eqid, cb_def_t cb, uintptr_t upara) { if (cb) later(0, eqid, (void *)cb, NULL, 0, upara); }
void later_id(int eqid, cb_id_t cb, uint32_t id, uintptr_t upara) { if (cb) later(1, eqid, (void *)cb, NULL, id, upara); }
void later_ptr(int eqid, cb_ptr_t cb, void *info, uintptr_t upara) { if (cb) later(2, eqid, (void *)cb, info, 0, upara); else free(info); }
void later_msg(int eqid, cb_rsp_t cb, DshMessage *m) { later(3, eqid, (void *)cb, m, 0, 0); }

/* ---- library ---- */
API void GemSetCommonLogFile(const char *dir, const char *file, int size)
{
	char d[1024];
	map_path(dir, d, sizeof d);
	lock();
	if (file && *file)
		snprintf(log_file, sizeof log_file, "%s%s%s", d, (d[0] && d[strlen(d) - 1] != '/') ? "/" : "", file);
	log_size = size;
	unlock();
	slog(-1, "GemSetCommonLogFile dir=%s file=%s size=%d", dir ? dir : "", file ? file : "", size);
}

API void GemSetLogHandle(void *h, int wm) { log_handle = h; log_wm = wm; }
API void *GemGetLogHandle(int *wm) { if (wm) *wm = log_wm; return log_handle; }
API void GemSetDebug(int flag) { debug_flag = flag; slog(-1, "GemSetDebug %d", flag); }
API void GemSetLogMode(int mode, int life) { log_mode = mode; log_life = life; slog(-1, "GemSetLogMode mode=%d life=%d", mode, life); }
API int GemSetMdlnLenFree(int f) { mdln_free = f; slog(-1, "GemSetMdlnLenFree %d", f); return 0; }
API void DshSetMemLeakCkFlag(int flag) { leak_flag = flag; slog(-1, "DshSetMemLeakCkFlag %d", flag); }
API void DshBeepAccept(int flag) { slog(-1, "DshBeepAccept %d", flag); }

API int GemSetupLibrary(int max_tab, const char *comm_file)
{
	slog(-1, "GemSetupLibrary max_tab=%d comm_file=%s", max_tab, comm_file);
	return (max_tab < 1 || max_tab > MAX_EQ) ? -1 : 0;
}

API int GemTerminateLibrary(void)
{
	int i;
	lock();
	for (i = 0; i < MAX_EQ; i++)
		if (g_eq[i].active) { eq_clear(&g_eq[i]); memset(&g_eq[i], 0, sizeof g_eq[i]); }
	unlock();
	slog(-1, "GemTerminateLibrary");
	return 0;
}

API int GemSetupEquipment(int eqid, const char *sysconf, int restore, char *err)
{
	char path[1024], e[256] = "";
	int r;
	if (eqid < 0 || eqid >= MAX_EQ) {
		if (err) strcpy(err, "eqid out of range");
		return -1;
	}
	map_path(sysconf, path, sizeof path);
	lock();
	if (g_eq[eqid].active) {
		unlock();
		if (err) strcpy(err, "equipment already set up");
		return -1;
	}
	memset(&g_eq[eqid], 0, sizeof g_eq[eqid]);
	r = def_load(eqid, path, e, sizeof e);
	if (r == 0) {
		g_eq[eqid].active = 1;
		g_eq[eqid].comm = 1;
	} else
		eq_clear(&g_eq[eqid]);
	unlock();
	if (err) strcpy(err, e);
	slog(eqid, "GemSetupEquipment file=%s restore=%d -> %d %s", path, restore, r, e);
	return r;
}

API void GemTerminateEquipment(int eqid)
{
	lock();
	if (eq_get(eqid)) { eq_clear(&g_eq[eqid]); memset(&g_eq[eqid], 0, sizeof g_eq[eqid]); }
	unlock();
	slog(eqid, "GemTerminateEquipment");
}

API int GemCheckTerminate(int eqid) { return eq_get(eqid) ? 1 : 0; }

API int GemSetS1F13_SEND(int eqid, int x)
{
	eq_t *e = eq_get(eqid);
	if (!e) return -1;
	e->s1f13_send = x;
	slog(eqid, "GemSetS1F13_SEND %d", x);
	return 0;
}

API int GemGetS1F13_SEND(int eqid) { eq_t *e = eq_get(eqid); return e ? e->s1f13_send : -1; }
API int GemGetHSMS_DEVICE(int eqid) { return eq_get(eqid) ? eqid : -1; }
/* HSMS selection: 0 = selected; the stand-in's peer selects as soon as the equipment is set up */
API int GemGetCommDeviceStatus(int device) { return eq_get(device) ? 0 : -1; }

API int GemSetDataFormat(int x, int format)
{
	if (x < 0 || x >= 32 || unit_size(format) <= 0) return -1;
	g_fmt[x] = format;
	slog(-1, "GemSetDataFormat id=%d format=%s", x, fmt_name(format));
	return 0;
}

API int GemGetDataFormat(int x) { return (x < 0 || x >= 32) ? -1 : g_fmt[x] ? g_fmt[x] : F_U4; }

void time_text(char *t)
{
	struct timeval tv;
	struct tm tm;
	gettimeofday(&tv, NULL);
	localtime_r(&tv.tv_sec, &tm);
	sprintf(t, "%04d%02d%02d%02d%02d%02d%02d", tm.tm_year + 1900, tm.tm_mon + 1, tm.tm_mday,
		tm.tm_hour, tm.tm_min, tm.tm_sec, (int)(tv.tv_usec / 10000));
}

static void serial(char *b) { strcpy(b, "STANDIN-0000-0001"); }
API void DshGetSerialNo(char *b) { if (b) serial(b); }

/* ---- communication: 1 disabled, 5 communicating (the peer answers S1F13 at once) ---- */
API int GemEnable(int eqid, cb_def_t cb, uintptr_t upara)
{
	eq_t *e = eq_get(eqid);
	if (!e) return -1;
	e->comm = 5;
	slog(eqid, "GemEnable S1F13 -> S1F14 COMMACK=0, communicating");
	later_def(eqid, cb, upara);
	return 0;
}

API int GemCancelEnable(int eqid)
{
	eq_t *e = eq_get(eqid);
	if (!e) return -1;
	e->comm = 1;
	slog(eqid, "GemCancelEnable");
	return 0;
}

API int GemDisable(int eqid, uint32_t ceid, cb_def_t cb, uintptr_t upara)
{
	eq_t *e = eq_get(eqid);
	if (!e) return -1;
	e->comm = 1;
	slog(eqid, "GemDisable ceid=%u", ceid);
	later_def(eqid, cb, upara);
	return 0;
}

API int GemGetEqCommState(int eqid) { eq_t *e = eq_get(eqid); return e ? e->comm : -1; }

static int set_rsv(int eqid, uint32_t *tab, int index, uint32_t id, const char *what)
{
	eq_t *e = eq_get(eqid);
	if (!e || index < 0 || index >= 32) return -1;
	tab[index] = id;
	slog(eqid, "GemSetReserved%s index=%d id=%u", what, index, id);
	return 0;
}

API int GemSetReservedCeid(int eqid, int index, uint32_t id) { return set_rsv(eqid, g_eq[eqid & 7].rsv_ce, index, id, "Ceid"); }
API int GemSetReservedEcid(int eqid, int index, uint32_t id) { return set_rsv(eqid, g_eq[eqid & 7].rsv_ec, index, id, "Ecid"); }
API int GemSetReservedSvid(int eqid, int index, uint32_t id) { return set_rsv(eqid, g_eq[eqid & 7].rsv_sv, index, id, "Svid"); }
API int GemSetReservedDvid(int eqid, int index, uint32_t id) { return set_rsv(eqid, g_eq[eqid & 7].rsv_dv, index, id, "Dvid"); }

API int GemGetReservedSvid(int eqid, int index, uint32_t *id)
{
	eq_t *e = eq_get(eqid);
	if (!e || index < 0 || index >= 32) return -1;
	*id = e->rsv_sv[index];
	return 0;
}

/* ---- registration of primary messages to receive ---- */
API int GemRegSecsMsg(int eqid, int s, int f, int queue_flag, void *cb)
{
	eq_t *e = eq_get(eqid);
	if (!e || s < 0 || s > 255 || f < 0 || f > 255) return -1;
	e->reg[s][f / 8] |= 1 << (f % 8);
	slog(eqid, "GemRegSecsMsg S%dF%d queue=%d", s, f, queue_flag);
	(void)cb;
	return 0;
}

API int GemRegMsgFunc(int eqid, int s, int f) { return GemRegSecsMsg(eqid, s, f, 1, NULL); }

API void GemInitSecsMsgReq(int eqid, int count, uintptr_t evt)
{
	eq_t *e = eq_get(eqid);
	if (e) e->poll_evt = evt;
	slog(eqid, "GemInitSecsMsgReq count=%d", count);
}

/* GemGetSecsMsgReq: gem_recv.c */

/* ---- transactions ---- */
API int GemAnySendReqTransaction(int eqid) { eq_t *e = eq_get(eqid); return e ? e->pending : -1; }
API int GemAnyRecvRspTransaction(int eqid) { return eq_get(eqid) ? 0 : -1; }
API int GemAnyRecvReqTransaction(int eqid) { return eq_get(eqid) ? 0 : -1; }
API int GemAnySendRspTransaction(int eqid) { return eq_get(eqid) ? 0 : -1; }

API int GemGetSendReqMgrTabInfo(int eqid, char *buff)
{
	eq_t *e = eq_get(eqid);
	if (!e) return -1;
	sprintf(buff, "EQ%d: %d send transaction(s) waiting for completion", eqid, e->pending);
	return e->pending;
}

API int GemGetRecvReqMgrTabInfo(int eqid, char *buff)
{
	if (!eq_get(eqid)) return -1;
	sprintf(buff, "EQ%d: no received transaction", eqid);
	return 0;
}
