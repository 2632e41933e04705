/*
 * Stand-in for the native GEM engine dshgemlib64.dll (built as libdshgemlib64.so and
 * libDshGemLib64.so). The real engine is a SECS/GEM communications engine that this machine
 * cannot have. This one keeps the equipment's objects in memory, loads them from a plain text
 * definition file, and answers every send as a host (or equipment) that accepts, writing one
 * log line per call. Nothing arrives unasked: no peer is connected.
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
	int lim_count;
	struct limit { int id; unsigned char *upper, *lower; } *lims;
	unsigned char *lim_min, *lim_max;
} var_t;

typedef struct { uint32_t id; char *name; int enabled; int n; uint32_t *ids; } link_t;	/* CE, RP */
typedef struct { uint32_t id; char *name; int alcd; char *altx; uint32_t ce_on, ce_off; int enabled, set; } alarm_t;
typedef struct { char *id; int n; char **ids; void *info; } named_t;	/* TR, CAR, PP, ... */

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
extern int g_fmt[16];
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

/* gem_def.c */
int unit_size(int fmt);
const char *fmt_name(int fmt);
int fmt_code(const char *name);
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

/* gem_secs.c: SECS-II bodies */
typedef struct { unsigned char *buf; int len, cap; } sx_t;
int sx_put(sx_t *w, int fmt, const void *data, int count);
int sx_str(sx_t *w, const char *s);
int sx_u4(sx_t *w, uint32_t x);
int sx_id(sx_t *w, int kind, uint32_t x);
int sx_get(const unsigned char **p, const unsigned char *end, int *fmt, int *count, const unsigned char **data);
void sx_host(int fmt, const unsigned char *src, int n, unsigned char *dst);
char *sx_text(const unsigned char *buf, int len, char *out, size_t n);

/* gem_obj.c: named objects (TR CAR SUBST PP FPP RCP PRJ CJ) */
const char *obj_def(eq_t *e, char **t, int n);
void pp_body(eq_t *e, const char *ppid, char *out, size_t n);
void obj_clear(eq_t *e);

#endif
