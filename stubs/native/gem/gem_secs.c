/*
 * Stand-in for the native GEM engine dshgemlib64.dll: SECS-II item encoding (format byte,
 * length bytes, big-endian items) for the message bodies the stand-in builds, reads and logs.
 * See gem.h.
 */
#include <stdio.h>
#include <string.h>
#include "gem.h"

/* append one item; L: count elements follow, data unused */
int sx_put(sx_t *w, int fmt, const void *data, int count)
{
	int u = fmt == F_L ? 0 : unit_size(fmt), i, j, n = fmt == F_L ? count : count * u, nb;
	unsigned char *d;
	if (u < 0 || count < 0) return -1;
	nb = n > 0xffff ? 3 : n > 0xff ? 2 : 1;
	if (w->len + 1 + nb + (fmt == F_L ? 0 : n) > w->cap) return -1;
	d = w->buf + w->len;
	*d++ = (unsigned char)((fmt << 2) | nb);
	for (i = nb - 1; i >= 0; i--) *d++ = (unsigned char)(n >> (8 * i));
	for (i = 0; fmt != F_L && i < count; i++)
		for (j = 0; j < u; j++)
			*d++ = ((const unsigned char *)data)[i * u + (u - 1 - j)];
	w->len = (int)(d - w->buf);
	return 0;
}

int sx_str(sx_t *w, const char *s) { return sx_put(w, F_A, s ? s : "", s ? (int)strlen(s) : 0); }
int sx_u4(sx_t *w, uint32_t x) { return sx_put(w, F_U4, &x, 1); }
int sx_id(sx_t *w, int kind, uint32_t x)
{
	int f = g_fmt[kind & 31] ? g_fmt[kind & 31] : F_U4;
	uint64_t v = x;
	unsigned char b[8];
	int u = unit_size(f);
	if (f == F_A) { char t[16]; snprintf(t, sizeof t, "%u", x); return sx_str(w, t); }
	if (u <= 0 || f == F_F4 || f == F_F8) return sx_u4(w, x);
	memcpy(b, &v, 8);
	return sx_put(w, f, b, 1);
}

/* read one item header; data points at the big-endian items; count: elements */
int sx_get(const unsigned char **p, const unsigned char *end, int *fmt, int *count, const unsigned char **data)
{
	const unsigned char *q = *p;
	int nb, n = 0, u;
	if (q >= end) return -1;
	*fmt = *q >> 2;
	nb = *q++ & 3;
	if (nb == 0 || q + nb > end) return -1;
	while (nb--) n = (n << 8) | *q++;
	u = *fmt == F_L ? 1 : unit_size(*fmt);
	if (u <= 0 || (*fmt != F_L && q + n > end)) return -1;
	*data = q;
	*count = *fmt == F_L ? n : n / u;
	*p = *fmt == F_L ? q : q + n;
	return 0;
}

/* the items of a big-endian body converted to host order (n items) */
void sx_host(int fmt, const unsigned char *src, int n, unsigned char *dst)
{
	int u = unit_size(fmt), i, j;
	for (i = 0; i < n; i++)
		for (j = 0; j < u; j++)
			dst[i * u + j] = src[i * u + (u - 1 - j)];
}

/* SML-like text of a body: <L[2] <U4 1> <A "x">> */
static int sx_text1(const unsigned char **p, const unsigned char *end, char *out, size_t n, int depth)
{
	int fmt, cnt, i;
	const unsigned char *data;
	size_t k;
	unsigned char tmp[4096];
	if (depth > 16 || sx_get(p, end, &fmt, &cnt, &data)) return snprintf(out, n, "<?>");
	if (fmt == F_L) {
		k = snprintf(out, n, "<L[%d]", cnt);
		for (i = 0; i < cnt && k + 8 < n; i++) {
			out[k++] = ' ';
			k += sx_text1(p, end, out + k, n - k, depth + 1);
		}
		k += snprintf(out + k, n - k, ">");
		return (int)(k < n ? k : n - 1);
	}
	k = snprintf(out, n, "<%s ", fmt_name(fmt));
	if (cnt * unit_size(fmt) > (int)sizeof tmp) cnt = (int)sizeof tmp / unit_size(fmt);
	sx_host(fmt, data, cnt, tmp);
	val_text(fmt, tmp, cnt, out + k, n - k);
	k += strlen(out + k);
	k += snprintf(out + k, n - k, ">");
	return (int)(k < n ? k : n - 1);
}

char *sx_text(const unsigned char *buf, int len, char *out, size_t n)
{
	const unsigned char *p = buf, *end = buf + len;
	size_t k = 0;
	out[0] = 0;
	while (buf && p < end && k + 8 < n)
		k += sx_text1(&p, end, out + k, n - k, 0);
	return out;
}
