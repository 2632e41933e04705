/*
 * Stand-in for the native GEM engine dshgemlib64.dll: primary messages from the other side.
 * The HSMS peer can't be had here; what it would send is dropped as plain-text files into
 * $DSHGEM_ROOT/recv/eq<eqid>/, one message a file, in the notation the stand-in's log prints:
 *     S2F41 W <L[2] <A "PP-Start"> <L[1] <L[2] <A "CARRIERID"> <A "CAR_R1">>>>
 * (stream and function, W when a reply is wanted, then the items: <L[n] ...>, <A "...">,
 * <U4 1 2>, <F8 1.5>, ...). See gem.h.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <ctype.h>
#include <dirent.h>
#include <sys/stat.h>
#include "gem.h"

static uint32_t next_trid;

static const char *skip_ws(const char *p) { while (isspace((unsigned char)*p)) p++; return p; }

/* one item at *p into w; 0 when it was read */
static int parse_sml(const char **pp, sx_t *w, int depth)
{
	const char *p = skip_ws(*pp), *q;
	char name[8], tok[64];
	unsigned char one[8], *items = NULL;
	int fmt, n = 0, k, r = -1, u, bad = 0;
	if (*p++ != '<' || depth > 32) return -1;
	for (k = 0; isalnum((unsigned char)*p) && k < 7; ) name[k++] = *p++;
	name[k] = 0;
	if ((fmt = fmt_code(name)) < 0) return -1;
	if (fmt == F_L) {
		sx_t c = { malloc((size_t)w->cap), 0, w->cap };
		if (*p == '[') while (*p && *p++ != ']');
		while (!bad && *(p = skip_ws(p)) == '<')
			if (!(bad = parse_sml(&p, &c, depth + 1))) n++;
		r = (bad || *p++ != '>' || sx_put(w, F_L, NULL, n) || w->len + c.len > w->cap) ? -1 : 0;
		if (!r) { memcpy(w->buf + w->len, c.buf, (size_t)c.len); w->len += c.len; }
		free(c.buf);
	} else if (fmt == F_A || fmt == F_J) {
		p = skip_ws(p);
		if (*p == '"' && (q = strchr(p + 1, '"')) != NULL) {
			r = sx_put(w, fmt, p + 1, (int)(q - p - 1));
			p = skip_ws(q + 1);
		} else
			r = sx_put(w, fmt, "", 0);
		if (*p++ != '>') r = -1;
	} else {
		u = unit_size(fmt);
		items = malloc(strlen(p) * (size_t)u + 1);
		for (r = 0; !r && *(p = skip_ws(p)) && *p != '>'; n++) {
			for (k = 0; *p && !isspace((unsigned char)*p) && *p != '>' && k < 63; ) tok[k++] = *p++;
			tok[k] = 0;
			if (!(r = parse_item(fmt, tok, one))) memcpy(items + n * u, one, (size_t)u);
		}
		if (!r) r = *p++ != '>' || sx_put(w, fmt, items, n) ? -1 : 0;
		free(items);
	}
	*pp = p;
	return r;
}

/* "S2F41 W <...>" -> the message; 0 when it was read */
static int parse_msg(const char *text, DshMessage *m, unsigned char *buf, int cap)
{
	sx_t w = { buf, 0, cap };
	const char *p = skip_ws(text);
	char *end;
	memset(m, 0, sizeof *m);
	if (toupper((unsigned char)*p++) != 'S') return -1;
	m->stream = (int)strtol(p, &end, 10);
	if (end == p || toupper((unsigned char)*end) != 'F') return -1;
	p = end + 1;
	m->function = (int)strtol(p, &end, 10);
	if (end == p || m->stream < 0 || m->stream > 255 || m->function < 0 || m->function > 255) return -1;
	p = skip_ws(end);
	if (toupper((unsigned char)*p) == 'W' && (!p[1] || isspace((unsigned char)p[1]) || p[1] == '<')) { m->wbit = 1; p = skip_ws(p + 1); }
	if (*p && parse_sml(&p, &w, 0)) return -1;
	if (*skip_ws(p)) return -1;
	m->buffer = buf;
	m->length = m->bufsize = w.len;
	return 0;
}

/* the oldest file of dir (by time, then name); 0 when one waits */
static int oldest(const char *dir, char *path, size_t n)
{
	DIR *d = opendir(dir);
	struct dirent *de;
	struct stat st;
	struct timespec best = { 0, 0 };
	char p[1280], name[256] = "";
	if (!d) return -1;
	while ((de = readdir(d)) != NULL) {
		if (de->d_name[0] == '.') continue;
		snprintf(p, sizeof p, "%s/%s", dir, de->d_name);
		if (stat(p, &st) || !S_ISREG(st.st_mode)) continue;
		if (!name[0] || st.st_mtim.tv_sec < best.tv_sec || (st.st_mtim.tv_sec == best.tv_sec
			&& (st.st_mtim.tv_nsec < best.tv_nsec || (st.st_mtim.tv_nsec == best.tv_nsec && strcmp(de->d_name, name) < 0)))) {
			best = st.st_mtim;
			snprintf(name, sizeof name, "%s", de->d_name);
		}
	}
	closedir(d);
	if (!name[0]) return -1;
	snprintf(path, n, "%s/%s", dir, name);
	return 0;
}

/* while communicating: the oldest waiting message of a registered stream/function, with a new trid */
API int GemGetSecsMsgReq(int eqid, TMSG_QUEUE_INFO *q)
{
	eq_t *e = eq_get(eqid);
	char dir[1024], path[1280], t[8192], *text;
	unsigned char *buf;
	DshMessage m;
	FILE *f;
	long size;
	int r;
	if (!e || e->comm != 5) return -1;
	snprintf(t, sizeof t, "\\recv\\eq%d", eqid);
	map_path(t, dir, sizeof dir);
	if (oldest(dir, path, sizeof path) || !(f = fopen(path, "rb"))) return -1;
	fseek(f, 0, SEEK_END);
	size = ftell(f);
	rewind(f);
	text = calloc((size_t)size + 1, 1);
	size = (long)fread(text, 1, (size_t)size, f);
	fclose(f);
	remove(path);
	buf = msg_buffer((size_t)size * 8 + 16);
	r = parse_msg(text, &m, buf, (int)size * 8 + 16);
	free(text);
	if (r || !(e->reg[m.stream][m.function / 8] & (1 << (m.function % 8)))) {
		if (r) slog(eqid, "received %s: not a message, dropped", path);
		else slog(eqid, "received S%dF%d: not registered, dropped", m.stream, m.function);
		DshFreeMsg(&(DshMessage){ .buffer = buf });
		return -1;
	}
	lock();
	q->trid = ++next_trid;
	unlock();
	q->msg = m;
	slog(eqid, "received S%dF%d%s trid=%u %s", m.stream, m.function, m.wbit ? " W" : "", q->trid, sx_text(m.buffer, m.length, t, sizeof t));
	return 0;
}
