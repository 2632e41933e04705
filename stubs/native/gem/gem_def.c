/*
 * Stand-in for the native GEM engine dshgemlib64.dll: item formats and values, the stand-in's
 * tables, and the loader of its equipment definition file (format: see the comment block at
 * the top of stubs/data/dshgemlib-64/cnf/equip00.cnf). See gem.h.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stdint.h>
#include "gem.h"

static const struct { const char *n; int c, u; } fmts[] = {
	{ "L", F_L, 4 }, { "B", F_B, 1 }, { "BOOL", F_BOOL, 1 }, { "A", F_A, 1 }, { "J", F_J, 1 },
	{ "I1", F_I1, 1 }, { "I2", F_I2, 2 }, { "I4", F_I4, 4 }, { "I8", F_I8, 8 }, { "U1", F_U1, 1 },
	{ "U2", F_U2, 2 }, { "U4", F_U4, 4 }, { "U8", F_U8, 8 }, { "F4", F_F4, 4 }, { "F8", F_F8, 8 } };

int unit_size(int fmt)
{
	size_t i;
	for (i = 0; i < sizeof fmts / sizeof fmts[0]; i++)
		if (fmts[i].c == fmt) return fmts[i].u;
	return -1;
}

const char *fmt_name(int fmt)
{
	size_t i;
	for (i = 0; i < sizeof fmts / sizeof fmts[0]; i++)
		if (fmts[i].c == fmt) return fmts[i].n;
	return "?";
}

int fmt_code(const char *name)
{
	size_t i;
	for (i = 0; i < sizeof fmts / sizeof fmts[0]; i++)
		if (!strcasecmp(fmts[i].n, name)) return fmts[i].c;
	return -1;
}

char *sdup(const char *s) { return strdup(s ? s : ""); }

static int is_text(int fmt) { return fmt == F_A || fmt == F_J; }

int parse_item(int fmt, const char *t, unsigned char *d)
{
	char *end;
	double f = 0;
	long long i = 0;
	unsigned long long u = 0;
	if (fmt == F_F4 || fmt == F_F8) f = strtod(t, &end);
	else if (fmt == F_BOOL && !strcasecmp(t, "true")) { i = 1; end = (char *)t + 4; }
	else if (fmt == F_BOOL && !strcasecmp(t, "false")) { i = 0; end = (char *)t + 5; }
	else if (fmt == F_U8) u = strtoull(t, &end, 0);
	else i = strtoll(t, &end, 0);
	if (*end || end == t) return -1;
	switch (fmt) {
	case F_B: case F_BOOL: case F_U1: case F_I1: *(uint8_t *)d = (uint8_t)i; break;
	case F_I2: case F_U2: { uint16_t x = (uint16_t)i; memcpy(d, &x, 2); break; }
	case F_I4: case F_U4: case F_L: { uint32_t x = (uint32_t)i; memcpy(d, &x, 4); break; }
	case F_I8: memcpy(d, &i, 8); break;
	case F_U8: memcpy(d, &u, 8); break;
	case F_F4: { float x = (float)f; memcpy(d, &x, 4); break; }
	case F_F8: memcpy(d, &f, 8); break;
	default: return -1;
	}
	return 0;
}

static double item_num(int fmt, const unsigned char *p)
{
	switch (fmt) {
	case F_B: case F_BOOL: case F_U1: return *p;
	case F_I1: return *(const int8_t *)p;
	case F_I2: { int16_t x; memcpy(&x, p, 2); return x; }
	case F_U2: { uint16_t x; memcpy(&x, p, 2); return x; }
	case F_I4: { int32_t x; memcpy(&x, p, 4); return x; }
	case F_U4: case F_L: { uint32_t x; memcpy(&x, p, 4); return x; }
	case F_I8: { int64_t x; memcpy(&x, p, 8); return (double)x; }
	case F_U8: { uint64_t x; memcpy(&x, p, 8); return (double)x; }
	case F_F4: { float x; memcpy(&x, p, 4); return x; }
	case F_F8: { double x; memcpy(&x, p, 8); return x; }
	}
	return 0;
}

/* items as text for the log: A/J quoted, numbers separated by spaces */
char *val_text(int fmt, const void *pv, int n, char *out, size_t outn)
{
	const unsigned char *p = pv;
	size_t k = 0;
	int i, u = unit_size(fmt);
	out[0] = 0;
	if (!p || n <= 0 || u <= 0) return out;
	if (is_text(fmt)) {
		snprintf(out, outn, "\"%.*s\"", n, (const char *)p);
		return out;
	}
	for (i = 0; i < n && k + 32 < outn; i++) {
		if (fmt == F_U8) { uint64_t x; memcpy(&x, p + i * u, 8); k += snprintf(out + k, outn - k, "%s%llu", i ? " " : "", (unsigned long long)x); }
		else if (fmt == F_I8) { int64_t x; memcpy(&x, p + i * u, 8); k += snprintf(out + k, outn - k, "%s%lld", i ? " " : "", (long long)x); }
		else k += snprintf(out + k, outn - k, fmt == F_F4 ? "%s%.7g" : "%s%.15g", i ? " " : "", item_num(fmt, p + i * u));
	}
	return out;
}

/* 0 when every item lies within [min, max] (an absent bound does not limit) */
int val_check(const var_t *v, const unsigned char *p, int n)
{
	int i, u = unit_size(v->fmt);
	if (n < 0 || (v->max_asize > 0 && n > v->max_asize) || !p) return -1;
	if (is_text(v->fmt) || v->fmt == F_L || u <= 0) return 0;
	for (i = 0; i < n; i++) {
		double x = item_num(v->fmt, p + i * u);
		if (v->min && x < item_num(v->fmt, v->min)) return -2;
		if (v->max && x > item_num(v->fmt, v->max)) return -3;
	}
	return 0;
}

/* a buffer of the variable's capacity holding n items of src (zero filled, NUL ended) */
unsigned char *val_copy(const var_t *v, const unsigned char *src, int n)
{
	int u = unit_size(v->fmt), cap = v->max_asize > n ? v->max_asize : n;
	unsigned char *d = calloc((size_t)(cap > 0 ? cap : 1) * (u > 0 ? u : 1) + 1, 1);
	if (src && n > 0) memcpy(d, src, (size_t)n * u);
	return d;
}

void vec_add(vec_t *v, void *x)
{
	if (v->n == v->cap) {
		v->cap = v->cap ? v->cap * 2 : 16;
		v->p = realloc(v->p, sizeof(void *) * v->cap);
	}
	v->p[v->n++] = x;
}

void vec_del(vec_t *v, int i)
{
	memmove(v->p + i, v->p + i + 1, sizeof(void *) * (v->n - i - 1));
	v->n--;
}

var_t *var_find(eq_t *e, uint32_t id, char kind)
{
	int i;
	for (i = 0; i < e->vars.n; i++) {
		var_t *v = e->vars.p[i];
		if (v->id == id) return (kind == 'V' || v->kind == kind) ? v : NULL;
	}
	return NULL;
}

link_t *link_find(vec_t *vec, uint32_t id)
{
	int i;
	for (i = 0; i < vec->n; i++)
		if (((link_t *)vec->p[i])->id == id) return vec->p[i];
	return NULL;
}

alarm_t *al_find(eq_t *e, uint32_t id)
{
	int i;
	for (i = 0; i < e->als.n; i++)
		if (((alarm_t *)e->als.p[i])->id == id) return e->als.p[i];
	return NULL;
}

int named_find(vec_t *vec, const char *id)
{
	int i;
	for (i = 0; i < vec->n; i++)
		if (!strcmp(((named_t *)vec->p[i])->id, id ? id : "")) return i;
	return -1;
}

void var_free(var_t *v)
{
	sd_free(&d_TLIMIT_INFO, v->limit);
	free(v->limit);
	free(v->name); free(v->units); free(v->val); free(v->nom); free(v->min); free(v->max); free(v->vids); free(v);
}

void link_free(link_t *l) { free(l->name); free(l->ids); free(l); }

void eq_clear(eq_t *e)
{
	int i;
	for (i = 0; i < e->vars.n; i++) var_free(e->vars.p[i]);
	for (i = 0; i < e->ces.n; i++) link_free(e->ces.p[i]);
	for (i = 0; i < e->rps.n; i++) link_free(e->rps.p[i]);
	for (i = 0; i < e->als.n; i++) { alarm_t *a = e->als.p[i]; free(a->name); free(a->altx); free(a); }
	free(e->vars.p); free(e->ces.p); free(e->rps.p); free(e->als.p);
	obj_clear(e);
}

/* ---- definition file ---- */
static int split(char *s, char **t, int max)
{
	int n = 0;
	for (;;) {
		while (*s == ' ' || *s == '\t' || *s == '\r' || *s == '\n') s++;
		if (!*s || n == max) return n;
		if (*s == '"') {
			t[n++] = ++s;
			while (*s && *s != '"') s++;
		} else {
			t[n++] = s;
			while (*s && *s != ' ' && *s != '\t' && *s != '\r' && *s != '\n') s++;
		}
		if (!*s) return n;
		*s++ = 0;
	}
}

static const char *opt(const char *t) { return strcmp(t, "-") ? t : ""; }

static unsigned char *one_item(int fmt, const char *t, int *bad)
{
	unsigned char *d;
	if (!strcmp(t, "-") || is_text(fmt) || fmt == F_L) return NULL;
	d = calloc(8, 1);
	if (parse_item(fmt, t, d)) *bad = 1;
	return d;
}

static const char *def_var(eq_t *e, char kind, char **t, int n)
{
	var_t *v;
	int i, bad = 0, u;
	if (n < 10) return "V/SV/DV/EC needs: id name format asize units min max nominal value...";
	if (fmt_code(t[3]) < 0) return "unknown format";
	v = calloc(1, sizeof *v);
	v->id = (uint32_t)strtoul(t[1], NULL, 0);
	v->kind = kind;
	v->name = sdup(t[2]);
	v->fmt = fmt_code(t[3]);
	v->max_asize = atoi(t[4]);
	v->min_asize = is_text(v->fmt) || v->fmt == F_L ? 0 : 1;
	v->units = sdup(opt(t[5]));
	v->min = one_item(v->fmt, t[6], &bad);
	v->max = one_item(v->fmt, t[7], &bad);
	v->nom = one_item(v->fmt, t[8], &bad);
	u = unit_size(v->fmt);
	if (is_text(v->fmt)) {
		v->asize = (int)strlen(opt(t[9]));
		if (v->max_asize < v->asize) v->max_asize = v->asize;
		v->val = val_copy(v, (const unsigned char *)opt(t[9]), v->asize);
	} else {
		v->asize = strcmp(t[9], "-") ? n - 9 : 0;
		if (v->max_asize < v->asize) v->max_asize = v->asize;
		v->val = val_copy(v, NULL, 0);
		for (i = 0; i < v->asize; i++)
			if (parse_item(v->fmt == F_L ? F_U4 : v->fmt, t[9 + i], v->val + i * u)) bad = 1;
		if (v->fmt == F_L) {
			v->vids = calloc((size_t)v->max_asize + 1, 4);
			memcpy(v->vids, v->val, (size_t)v->asize * 4);
		}
	}
	vec_add(&e->vars, v);
	return bad ? "bad value" : NULL;
}

static const char *def_link(vec_t *vec, char **t, int n, int first)
{
	link_t *l;
	int i;
	if (n < first) return "CE needs: id name enabled rpid... / RP needs: id name vid...";
	l = calloc(1, sizeof *l);
	l->id = (uint32_t)strtoul(t[1], NULL, 0);
	l->name = sdup(t[2]);
	l->enabled = first == 4 ? atoi(t[3]) : 1;
	l->n = n - first;
	l->ids = calloc((size_t)l->n + 1, 4);
	for (i = 0; i < l->n; i++) l->ids[i] = (uint32_t)strtoul(t[first + i], NULL, 0);
	vec_add(vec, l);
	return NULL;
}

static const char *def_al(eq_t *e, char **t, int n)
{
	alarm_t *a;
	if (n < 8) return "AL needs: id name alcd altx ceid_on ceid_off enabled";
	a = calloc(1, sizeof *a);
	a->id = (uint32_t)strtoul(t[1], NULL, 0);
	a->name = sdup(t[2]);
	a->alcd = (int)strtol(t[3], NULL, 0);
	a->altx = sdup(t[4]);
	a->ce_on = (uint32_t)strtoul(t[5], NULL, 0);
	a->ce_off = (uint32_t)strtoul(t[6], NULL, 0);
	a->enabled = atoi(t[7]);
	vec_add(&e->als, a);
	return NULL;
}

static const char *def_limit(eq_t *e, char **t, int n)
{
	var_t *v;
	unsigned char *up, *lo;
	int bad = 0;
	if (n < 5) return "LIMIT needs: vid limitid upperdb lowerdb";
	if (!(v = var_find(e, (uint32_t)strtoul(t[1], NULL, 0), 'V'))) return "LIMIT names an unknown variable";
	if (!v->limit) {
		v->limit = calloc(1, sizeof *v->limit);
		DshInitTLIMIT_INFO(v->limit, v->id, v->fmt, 1, 0);
	}
	up = one_item(v->fmt, t[3], &bad);
	lo = one_item(v->fmt, t[4], &bad);
	DshPutTLIMIT_INFO(v->limit, atoi(t[2]), up, lo);
	free(up);
	free(lo);
	return bad ? "bad value" : NULL;
}

static const char *def_spool(eq_t *e, char **t, int n)
{
	int s = atoi(t[1]), i;
	if (n < 2 || s < 0 || s > 255 || n - 2 > 32) return "SPOOL needs: stream function...";
	e->spool[s][0] = n - 2;
	for (i = 2; i < n; i++) e->spool[s][i - 1] = atoi(t[i]);
	return NULL;
}

int def_load(int eqid, const char *path, char *err, size_t errn)
{
	eq_t *e = &g_eq[eqid];
	char line[4096], *t[300];
	const char *msg;
	int n, ln = 0;
	FILE *f = fopen(path, "r");
	if (!f) {
		snprintf(err, errn, "cannot open %s", path);
		return -1;
	}
	while (fgets(line, sizeof line, f)) {
		ln++;
		n = split(line, t, 300);
		if (n == 0 || t[0][0] == '#') continue;
		if (!strcmp(t[0], "V") || !strcmp(t[0], "SV") || !strcmp(t[0], "DV") || !strcmp(t[0], "EC"))
			msg = def_var(e, t[0][1] ? t[0][0] : 'V', t, n);
		else if (!strcmp(t[0], "CE")) msg = def_link(&e->ces, t, n, 4);
		else if (!strcmp(t[0], "RP")) msg = def_link(&e->rps, t, n, 3);
		else if (!strcmp(t[0], "AL")) msg = def_al(e, t, n);
		else if (!strcmp(t[0], "LIMIT")) msg = def_limit(e, t, n);
		else if (!strcmp(t[0], "SPOOL")) msg = def_spool(e, t, n);
		else if (!strcmp(t[0], "INCLUDE") && n == 2) {
			char inc[1024];
			const char *slash = strrchr(path, '/');
			snprintf(inc, sizeof inc, "%.*s%s", slash ? (int)(slash - path + 1) : 0, path, t[1]);
			if (def_load(eqid, inc, err, errn)) {
				fclose(f);
				return -2;
			}
			msg = NULL;
		} else msg = obj_def(e, t, n);
		if (msg) {
			snprintf(err, errn, "%s line %d: %s", path, ln, msg);
			fclose(f);
			return -2;
		}
	}
	fclose(f);
	return 0;
}
