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

/* reply struct: filled in *out for send_wait; for a callback the stand-in's own copy */
void *reply_struct(void *out, size_t size, cb_ptr_t cb)
{
	return cb ? calloc(1, size) : out;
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
