/*
 * Stand-in for the native GEM engine dshgemlib64.dll: a description of every shared struct
 * (gem_structs.h), with which the stand-in frees, copies and logs them. Field kinds:
 * i/u/h int, s char*, x opaque or variant pointer (not followed), b pointer to one item,
 * A array (S char*[n], I int[n]), P T*[n], R -> T, E embedded T,
 * V value by its format and size fields (format L: T*[size], or -> T when marked one),
 * VA void*[n] of such values. See gem.h.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include "gem.h"

typedef struct { uint32_t vid; void *name; void *units; } TSV_NAME;

#define O(T, f) (int)offsetof(T, f)
#define F(T, f, k) { #f, #k[0], 0, O(T, f), -1, -1, -1, NULL, 0 }
#define E(T, f, S) { #f, 'e', 0, O(T, f), -1, -1, -1, &d_##S, 0 }
#define A(T, f, k, c) { #f, 'a', #k[0], O(T, f), O(T, c), -1, -1, NULL, 0 }
#define P(T, f, c, S) { #f, 'p', 0, O(T, f), O(T, c), -1, -1, &d_##S, 0 }
#define R(T, f, S) { #f, 'r', 0, O(T, f), -1, -1, -1, &d_##S, 0 }
#define V(T, f, fm, sz, S, one) { #f, 'v', 0, O(T, f), -1, O(T, fm), O(T, sz), S, one }
#define VA(T, f, c, fm, sz) { #f, 'w', 0, O(T, f), O(T, c), O(T, fm), O(T, sz), NULL, 0 }
#define D(T, ...) static const fd_t f_##T[] = { __VA_ARGS__ }; \
	const sd_t d_##T = { #T, sizeof(T), f_##T, sizeof f_##T / sizeof f_##T[0] };

#define PTR(p, off) (*(void **)((char *)(p) + (off)))
#define INT(p, off) (*(int32_t *)((char *)(p) + (off)))

/* TVOID_LIST as the lists of control job attributes 4, 5 and 7 */
static const fd_t f_vl_stat[] = { F(TVOID_LIST, void_count, i), P(TVOID_LIST, void_list, void_count, TMTRL_OUT_STAT) };
static const fd_t f_vl_spec[] = { F(TVOID_LIST, void_count, i), P(TVOID_LIST, void_list, void_count, TMTRL_OUT_SPEC) };
static const fd_t f_vl_ctrl[] = { F(TVOID_LIST, void_count, i), P(TVOID_LIST, void_list, void_count, TCTRL_SPEC) };
const sd_t d_vl_stat = { "TVOID_LIST", sizeof(TVOID_LIST), f_vl_stat, 2 };
const sd_t d_vl_spec = { "TVOID_LIST", sizeof(TVOID_LIST), f_vl_spec, 2 };
const sd_t d_vl_ctrl = { "TVOID_LIST", sizeof(TVOID_LIST), f_vl_ctrl, 2 };
static const sd_t d_str = { "char*", 0, NULL, 0 };

/* what a variant attribute points at: &d_str for a text, a struct, or NULL for a number */
static const sd_t *variant(const sd_t *d, const void *p)
{
	int x = d == &d_TOBJ_ATTR_INFO ? ((const TOBJ_ATTR_INFO *)p)->attr_index : d == &d_TCACT_PARA ? ((const TCACT_PARA *)p)->attr_index : -1;
	if (d == &d_TOBJ_ATTR_INFO) {
		static const sd_t *cj[] = { &d_str, &d_TCJ_TEXT_INFO, &d_TCJ_TEXT_INFO, &d_str, &d_vl_stat, &d_vl_spec,
			&d_TPAUSE_EVENT, &d_vl_ctrl, NULL, &d_TPRJ_STATE_LIST };
		return x >= 0 && x < 10 ? cj[x] : NULL;
	}
	if (d == &d_TCACT_PARA) {
		static const sd_t *ca[] = { &d_str, &d_str, NULL, NULL, NULL, &d_TCACT_CONTENT, &d_str, &d_TCACT_SLOT_INFO,
			NULL, NULL, &d_str };
		return x >= 0 && x < 11 ? ca[x] : NULL;
	}
	if (d == &d_TPACT_PARA) {
		static const sd_t *pa[] = { &d_str, &d_str, NULL, NULL, NULL, &d_TPACT_CONTENTMAP, &d_str, &d_TPACT_SLOTMAP,
			NULL, NULL, &d_str };
		x = ((const TPACT_PARA *)p)->attr_index;
		return x >= 0 && x < 11 ? pa[x] : NULL;
	}
	if (d == &d_TRTC_ATTR_INFO) {
		static const sd_t *rt[] = { &d_str, &d_str, NULL, NULL, NULL, &d_TPACT_CONTENTMAP, &d_str, NULL,
			&d_TPACT_SLOTMAP, NULL };
		x = ((const TRTC_ATTR_INFO *)p)->attr_index;
		return x >= 0 && x < 10 ? rt[x] : NULL;
	}
	if (d == &d_TRACT_PARA) {
		x = ((const TRACT_PARA *)p)->sp_index;
		return x == 0 || x == 2 || x == 3 ? &d_str : NULL;
	}
	return NULL;
}

int vbytes(int fmt, int size)
{
	int u = unit_size(fmt);
	if (size <= 0 && fmt != F_A && fmt != F_J) return 0;
	if (fmt == F_A || fmt == F_J) return (size > 0 ? size : 0) + 1;
	return fmt == F_L || u <= 0 ? 0 : size * u;
}

static void *mdup(const void *p, size_t n)
{
	void *d;
	if (!p) return NULL;
	d = malloc(n ? n : 1);
	memcpy(d, p, n);
	return d;
}

void sd_free(const sd_t *d, void *p)
{
	int i, j, n;
	if (!p) return;
	for (i = 0; i < d->n; i++) {
		const fd_t *f = &d->f[i];
		void **pp = (void **)((char *)p + f->off), **arr = *pp;
		n = f->cnt >= 0 ? INT(p, f->cnt) : 0;
		const sd_t *vt = f->kind == 'x' ? variant(d, p) : NULL;
		if (vt == &d_str) { free(*pp); *pp = NULL; continue; }
		if (vt) { sd_free(vt, *pp); free(*pp); *pp = NULL; continue; }
		switch (f->kind) {
		case 'e': sd_free(f->sub, (char *)p + f->off); continue;
		case 'a':
			if (f->ek == 'S' && arr) for (j = 0; j < n; j++) free(arr[j]);
			break;
		case 'p':
			if (arr) for (j = 0; j < n; j++) { sd_free(f->sub, arr[j]); free(arr[j]); }
			break;
		case 'r': sd_free(f->sub, *pp); break;
		case 'v':
			if (INT(p, f->fmt) == F_L && f->sub && *pp) {
				if (f->one) sd_free(f->sub, *pp);
				else for (j = 0; j < INT(p, f->size); j++) { sd_free(f->sub, arr[j]); free(arr[j]); }
			}
			break;
		case 'w':
			if (arr) for (j = 0; j < n; j++) free(arr[j]);
			break;
		case 's': case 'b': break;
		default: continue;
		}
		free(*pp);
		*pp = NULL;
	}
}

void sd_copy(const sd_t *d, void *dst, const void *src)
{
	int i, j, n;
	memcpy(dst, src, d->size);
	for (i = 0; i < d->n; i++) {
		const fd_t *f = &d->f[i];
		void **pp = (void **)((char *)dst + f->off), **arr = *pp, **na;
		n = f->cnt >= 0 ? INT(src, f->cnt) : 0;
		const sd_t *vt = f->kind == 'x' ? variant(d, src) : NULL;
		if (!*pp && f->kind != 'e') continue;
		if (vt == &d_str) { *pp = strdup(*pp); continue; }
		if (vt) { *pp = malloc(vt->size); sd_copy(vt, *pp, arr); continue; }
		switch (f->kind) {
		case 'e': sd_copy(f->sub, pp, (char *)src + f->off); break;
		case 's': *pp = strdup(*pp); break;
		case 'b': *pp = mdup(*pp, 8); break;
		case 'a':
			*pp = mdup(arr, (size_t)n * (f->ek == 'S' ? sizeof(void *) : 4));
			if (f->ek == 'S') for (j = 0; j < n; j++) if (arr[j]) ((char **)*pp)[j] = strdup(arr[j]);
			break;
		case 'p':
			na = calloc((size_t)n + 1, sizeof(void *));
			for (j = 0; j < n; j++) if (arr[j]) { na[j] = malloc(f->sub->size); sd_copy(f->sub, na[j], arr[j]); }
			*pp = na;
			break;
		case 'r':
			*pp = malloc(f->sub->size);
			sd_copy(f->sub, *pp, arr);
			break;
		case 'v':
			if (INT(src, f->fmt) == F_L && f->sub && f->one) {
				*pp = malloc(f->sub->size);
				sd_copy(f->sub, *pp, arr);
			} else if (INT(src, f->fmt) == F_L && f->sub) {
				n = INT(src, f->size);
				na = calloc((size_t)n + 1, sizeof(void *));
				for (j = 0; j < n; j++) if (arr[j]) { na[j] = malloc(f->sub->size); sd_copy(f->sub, na[j], arr[j]); }
				*pp = na;
			} else
				*pp = mdup(arr, vbytes(INT(src, f->fmt), INT(src, f->size)));
			break;
		case 'w':
			na = calloc((size_t)n + 1, sizeof(void *));
			for (j = 0; j < n; j++) na[j] = mdup(arr[j], vbytes(INT(src, f->fmt), INT(src, f->size)));
			*pp = na;
			break;
		}
	}
}

/* {field=value ...} for the log */
size_t sd_text(const sd_t *d, const void *p, char *out, size_t n)
{
	size_t k = 0;
	int i, j, c;
	char t[1024];
#define PUT(...) do { if (k < n) k += snprintf(out + k, n - k, __VA_ARGS__); } while (0)
	PUT("{");
	for (i = 0; p && i < d->n && k + 8 < n; i++) {
		const fd_t *f = &d->f[i];
		void *v = PTR(p, f->off), **arr = v;
		c = f->cnt >= 0 ? INT(p, f->cnt) : 0;
		const sd_t *vt = f->kind == 'x' ? variant(d, p) : NULL;
		PUT("%s%s=", i ? " " : "", f->name);
		if (vt == &d_str) { PUT("\"%s\"", v ? (char *)v : ""); continue; }
		if (vt) { if (k < n) k += sd_text(vt, v, out + k, n - k); continue; }
		switch (f->kind) {
		case 'i': PUT("%d", INT(p, f->off)); break;
		case 'u': PUT("%u", (uint32_t)INT(p, f->off)); break;
		case 'h': PUT("%u", *(uint16_t *)((char *)p + f->off)); break;
		case 's': PUT("\"%s\"", v ? (char *)v : ""); break;
		case 'x': PUT("%ld", (long)(intptr_t)v); break;
		case 'b': PUT("%p", v); break;
		case 'e': if (k < n) k += sd_text(f->sub, (char *)p + f->off, out + k, n - k); break;
		case 'r': if (k < n) k += v ? sd_text(f->sub, v, out + k, n - k) : (size_t)snprintf(out + k, n - k, "-"); break;
		case 'a': case 'p': case 'w':
			PUT("[");
			for (j = 0; v && j < c && k + 8 < n; j++) {
				if (j) PUT(",");
				if (f->kind == 'p') { if (k < n) k += sd_text(f->sub, arr[j], out + k, n - k); }
				else if (f->kind == 'w') PUT("%s", val_text(INT(p, f->fmt), arr[j], INT(p, f->size), t, sizeof t));
				else if (f->ek == 'S') PUT("\"%s\"", arr[j] ? (char *)arr[j] : "");
				else PUT("%d", ((int32_t *)v)[j]);
			}
			PUT("]");
			break;
		case 'v':
			c = INT(p, f->size);
			if (INT(p, f->fmt) == F_L && f->sub && v) {
				if (f->one) { if (k < n) k += sd_text(f->sub, v, out + k, n - k); break; }
				PUT("[");
				for (j = 0; j < c && k + 8 < n; j++) { if (j) PUT(","); if (k < n) k += sd_text(f->sub, arr[j], out + k, n - k); }
				PUT("]");
			} else
				PUT("<%s %s>", fmt_name(INT(p, f->fmt)), val_text(INT(p, f->fmt), v, c, t, sizeof t));
			break;
		}
	}
	PUT("}");
	return k < n ? k : n - 1;
#undef PUT
}

/* the text of a struct in a static-free buffer of the caller */
char *sd_str(const sd_t *d, const void *p, char *out, size_t n)
{
	out[0] = 0;
	if (p) sd_text(d, p, out, n);
	return out;
}

D(TSV_NAME, F(TSV_NAME,vid,u), F(TSV_NAME,name,s), F(TSV_NAME,units,s))
D(DshMessage, F(DshMessage,stream,i), F(DshMessage,function,i), F(DshMessage,wbit,i), F(DshMessage,length,i), F(DshMessage,buffer,x), F(DshMessage,bufsize,i))
D(SYSTEMTIME, F(SYSTEMTIME,wYear,h), F(SYSTEMTIME,wMonth,h), F(SYSTEMTIME,wDayOfWeek,h), F(SYSTEMTIME,wDay,h), F(SYSTEMTIME,wHour,h), F(SYSTEMTIME,wMinute,h), F(SYSTEMTIME,wSecond,h), F(SYSTEMTIME,wMilliseconds,h))
D(TMSG_QUEUE_INFO, F(TMSG_QUEUE_INFO,trid,u), E(TMSG_QUEUE_INFO,msg,DshMessage))
D(TDshList, F(TDshList,max_list,i), F(TDshList,wtime,i), F(TDshList,count,i), F(TDshList,list,x), F(TDshList,sync,x))
D(TERR_INFO, F(TERR_INFO,errcode,i), F(TERR_INFO,errtext,s))
D(TBACKUP_INFO, F(TBACKUP_INFO,rec_count,i), F(TBACKUP_INFO,file_name,s), F(TBACKUP_INFO,time_stamp,s), F(TBACKUP_INFO,generation,i))
D(TBIN_DLIST, F(TBIN_DLIST,count,i), A(TBIN_DLIST,id_list,I,count), A(TBIN_DLIST,name_list,S,count))
D(TTEXT_DLIST, F(TTEXT_DLIST,count,i), A(TTEXT_DLIST,id_list,S,count), A(TTEXT_DLIST,name_list,S,count))
D(TV_INFO, F(TV_INFO,name,s), F(TV_INFO,format,i), F(TV_INFO,asize,i), F(TV_INFO,max_asize,i), F(TV_INFO,min_asize,i), V(TV_INFO,val,format,asize,NULL,0), V(TV_INFO,nominal,format,asize,NULL,0), V(TV_INFO,max,format,asize,NULL,0), V(TV_INFO,min,format,asize,NULL,0), F(TV_INFO,limitid_count,i), F(TV_INFO,ce_count,i), A(TV_INFO,ceid,I,ce_count), A(TV_INFO,ce_name,S,ce_count), F(TV_INFO,units,s))
D(TEC_INFO, F(TEC_INFO,name,s), F(TEC_INFO,format,i), F(TEC_INFO,asize,i), F(TEC_INFO,max_asize,i), F(TEC_INFO,min_asize,i), V(TEC_INFO,val,format,asize,NULL,0), V(TEC_INFO,nominal,format,asize,NULL,0), V(TEC_INFO,max,format,asize,NULL,0), V(TEC_INFO,min,format,asize,NULL,0), F(TEC_INFO,limitid_count,i), F(TEC_INFO,ce_count,i), A(TEC_INFO,ceid,I,ce_count), A(TEC_INFO,ce_name,S,ce_count), F(TEC_INFO,units,s))
D(TSV_INFO, F(TSV_INFO,name,s), F(TSV_INFO,format,i), F(TSV_INFO,asize,i), F(TSV_INFO,max_asize,i), F(TSV_INFO,min_asize,i), V(TSV_INFO,val,format,asize,NULL,0), V(TSV_INFO,nominal,format,asize,NULL,0), V(TSV_INFO,max,format,asize,NULL,0), V(TSV_INFO,min,format,asize,NULL,0), F(TSV_INFO,limitid_count,i), F(TSV_INFO,ce_count,i), A(TSV_INFO,ceid,I,ce_count), A(TSV_INFO,ce_name,S,ce_count), F(TSV_INFO,units,s))
D(TV_VALUE, F(TV_VALUE,format,i), F(TV_VALUE,asize,i), V(TV_VALUE,value,format,asize,&d_TV_VALUE_LIST,1))
D(TV_VALUE_LIST, F(TV_VALUE_LIST,count,i), P(TV_VALUE_LIST,vv_list,count,TV_VALUE))
D(TEC_NAME, F(TEC_NAME,ecid,u), F(TEC_NAME,name,s), F(TEC_NAME,format,i), F(TEC_NAME,asize,i), V(TEC_NAME,ecmin,format,asize,NULL,0), V(TEC_NAME,ecmax,format,asize,NULL,0), V(TEC_NAME,ecdef,format,asize,NULL,0), F(TEC_NAME,units,s))
D(TEC_NAME_LIST, F(TEC_NAME_LIST,count,i), P(TEC_NAME_LIST,name_list,count,TEC_NAME))
D(TSV_NAME_LIST, F(TSV_NAME_LIST,count,i), P(TSV_NAME_LIST,name_list,count,TSV_NAME))
D(TLIMIT_INFO, F(TLIMIT_INFO,vid,u), F(TLIMIT_INFO,format,i), F(TLIMIT_INFO,asize,i), F(TLIMIT_INFO,count,i), A(TLIMIT_INFO,limit_id,I,count), VA(TLIMIT_INFO,upperdb,count,format,asize), VA(TLIMIT_INFO,lowerdb,count,format,asize))
D(TLIMIT_LIST, F(TLIMIT_LIST,count,i), P(TLIMIT_LIST,limit_list,count,TLIMIT_INFO))
D(TLIMIT_ERR_INFO, F(TLIMIT_ERR_INFO,vid,u), F(TLIMIT_ERR_INFO,lvack,i), F(TLIMIT_ERR_INFO,lmt_count,i), A(TLIMIT_ERR_INFO,limit_id,I,lmt_count), A(TLIMIT_ERR_INFO,limitack,I,lmt_count))
D(TLIMIT_ERR_LIST, F(TLIMIT_ERR_LIST,vlaack,i), F(TLIMIT_ERR_LIST,err_count,i), P(TLIMIT_ERR_LIST,limit_list,err_count,TLIMIT_ERR_INFO))
D(TLIMIT_ID_INFO, F(TLIMIT_ID_INFO,limit_id,u), F(TLIMIT_ID_INFO,upperdb,b), F(TLIMIT_ID_INFO,lowerdb,b))
D(TLIMIT_RSP_INFO, F(TLIMIT_RSP_INFO,vid,u), V(TLIMIT_RSP_INFO,limit_min,format,asize,NULL,0), V(TLIMIT_RSP_INFO,limit_max,format,asize,NULL,0), F(TLIMIT_RSP_INFO,units,s), F(TLIMIT_RSP_INFO,format,i), F(TLIMIT_RSP_INFO,asize,i), F(TLIMIT_RSP_INFO,limit_count,i), P(TLIMIT_RSP_INFO,limitid_list,limit_count,TLIMIT_ID_INFO))
D(TLIMIT_RSP_LIST, F(TLIMIT_RSP_LIST,vid_count,i), P(TLIMIT_RSP_LIST,limit_list,vid_count,TLIMIT_RSP_INFO))
D(TVLIMIT_EVENT_INFO, F(TVLIMIT_EVENT_INFO,vid,u), F(TVLIMIT_EVENT_INFO,value,b), F(TVLIMIT_EVENT_INFO,direction,i))
D(TAL_INFO, F(TAL_INFO,alid,u), F(TAL_INFO,name,s), F(TAL_INFO,alcd,i), F(TAL_INFO,altx,s), F(TAL_INFO,enabled,i))
D(TAL_S5F1_INFO, F(TAL_S5F1_INFO,alcd,i), F(TAL_S5F1_INFO,alid,u), F(TAL_S5F1_INFO,altx,s))
D(TAL_S5F6_LIST, F(TAL_S5F6_LIST,count,i), P(TAL_S5F6_LIST,al_list,count,TAL_S5F1_INFO))
D(TCE_INFO, F(TCE_INFO,name,s), F(TCE_INFO,ceed,i), F(TCE_INFO,rp_count,i), A(TCE_INFO,rpid,I,rp_count), A(TCE_INFO,rpname,S,rp_count))
D(TCE_LINK, F(TCE_LINK,ceid,u), F(TCE_LINK,count,i), A(TCE_LINK,rpid_list,I,count))
D(TCE_LIST, F(TCE_LIST,count,i), P(TCE_LIST,ce_list,count,TCE_LINK))
D(TV_CONTENT, F(TV_CONTENT,vid,u), F(TV_CONTENT,format,i), F(TV_CONTENT,asize,i), V(TV_CONTENT,dptr,format,asize,&d_TV_CONTENT,0))
D(TRP_CONTENT, F(TRP_CONTENT,rpid,u), F(TRP_CONTENT,v_count,i), P(TRP_CONTENT,v_list,v_count,TV_CONTENT))
D(TCE_CONTENT, F(TCE_CONTENT,dataid,u), F(TCE_CONTENT,ceid,u), F(TCE_CONTENT,rp_count,i), P(TCE_CONTENT,rp_list,rp_count,TRP_CONTENT))
D(TRP_INFO, F(TRP_INFO,name,s), F(TRP_INFO,v_count,i), A(TRP_INFO,vid,I,v_count), A(TRP_INFO,vname,S,v_count))
D(TRP_DEFINE, F(TRP_DEFINE,rpid,u), F(TRP_DEFINE,count,i), A(TRP_DEFINE,vid_list,I,count))
D(TRP_LIST, F(TRP_LIST,count,i), P(TRP_LIST,rp_list,count,TRP_DEFINE))
D(TTRACE_INFO, F(TTRACE_INFO,trid,s), F(TTRACE_INFO,dsper,s), F(TTRACE_INFO,dsper_time,i), F(TTRACE_INFO,totsmp,i), F(TTRACE_INFO,repgsz,i), F(TTRACE_INFO,svid_count,i), A(TTRACE_INFO,svid_list,I,svid_count))
D(TTRACE_SV, F(TTRACE_SV,format,i), F(TTRACE_SV,asize,i), V(TTRACE_SV,sv,format,asize,&d_TTRACE_SV,0))
D(TTRACE_DATA, F(TTRACE_DATA,trid,s), F(TTRACE_DATA,smpln,i), F(TTRACE_DATA,stime,s), F(TTRACE_DATA,count,i), P(TTRACE_DATA,sv_list,count,TTRACE_SV))
D(TSTRE_INFO, F(TSTRE_INFO,stream,i), F(TSTRE_INFO,f_count,i), A(TSTRE_INFO,func_list,I,f_count))
D(TSPOOL_INFO, F(TSPOOL_INFO,s_count,i), P(TSPOOL_INFO,stre_list,s_count,TSTRE_INFO))
D(TSTRE_ERR_INFO, F(TSTRE_ERR_INFO,stream,i), F(TSTRE_ERR_INFO,strack,i), F(TSTRE_ERR_INFO,f_count,i), A(TSTRE_ERR_INFO,func_list,I,f_count))
D(TSPOOL_ERR_INFO, F(TSPOOL_ERR_INFO,rsack,i), F(TSPOOL_ERR_INFO,err_count,i), P(TSPOOL_ERR_INFO,stre_list,err_count,TSTRE_ERR_INFO))
D(TRCMD_PARA, F(TRCMD_PARA,cpname,s), F(TRCMD_PARA,cpval_fmt,i), F(TRCMD_PARA,cpval_size,i), V(TRCMD_PARA,cpval,cpval_fmt,cpval_size,&d_TRCMD_PARA,0))
D(TRCMD_INFO, F(TRCMD_INFO,rcmd,s), F(TRCMD_INFO,cp_count,i), P(TRCMD_INFO,list,cp_count,TRCMD_PARA))
D(TRCMD_HERR_INFO, F(TRCMD_HERR_INFO,hcack,i), F(TRCMD_HERR_INFO,err_count,i), A(TRCMD_HERR_INFO,cpname_list,S,err_count), A(TRCMD_HERR_INFO,cpack_list,I,err_count))
D(TRCMD_ERR_INFO, F(TRCMD_ERR_INFO,hcack,i), F(TRCMD_ERR_INFO,err_count,i), A(TRCMD_ERR_INFO,cpname_list,S,err_count), A(TRCMD_ERR_INFO,cpack_list,I,err_count))
D(TERCMD_PARA, F(TERCMD_PARA,cp_name,s), F(TERCMD_PARA,cp_fmt,i), F(TERCMD_PARA,cp_size,i), V(TERCMD_PARA,cp_val,cp_fmt,cp_size,&d_TERCMD_PARA,0))
D(TERCMD_INFO, F(TERCMD_INFO,objspec,s), F(TERCMD_INFO,rcmd,s), F(TERCMD_INFO,cp_count,i), P(TERCMD_INFO,cp_list,cp_count,TERCMD_PARA))
D(TERCMD_HERR_INFO, F(TERCMD_HERR_INFO,hcack,i), F(TERCMD_HERR_INFO,err_count,i), A(TERCMD_HERR_INFO,cpname_list,S,err_count), A(TERCMD_HERR_INFO,cepack_list,I,err_count))
D(TERCMD_ERR_INFO, F(TERCMD_ERR_INFO,hcack,i), F(TERCMD_ERR_INFO,err_count,i), A(TERCMD_ERR_INFO,cpname_list,S,err_count), A(TERCMD_ERR_INFO,cepack_list,I,err_count))
D(TSLOT_INFO, F(TSLOT_INFO,slotid,i), F(TSLOT_INFO,mid,s), F(TSLOT_INFO,substid,s), F(TSLOT_INFO,substloc,s))
D(TCAR_INFO, F(TCAR_INFO,carid,s), F(TCAR_INFO,state,i), F(TCAR_INFO,capacity,i), F(TCAR_INFO,usage,s), F(TCAR_INFO,map_status,i), F(TCAR_INFO,id_status,i), F(TCAR_INFO,acc_status,i), F(TCAR_INFO,location,s), F(TCAR_INFO,slot_count,i), P(TCAR_INFO,slot_list,slot_count,TSLOT_INFO))
D(TCACT_CONTENT, F(TCACT_CONTENT,count,i), A(TCACT_CONTENT,lotid,S,count), A(TCACT_CONTENT,substid,S,count))
D(TCACT_SLOT_INFO, F(TCACT_SLOT_INFO,count,i), A(TCACT_SLOT_INFO,slot_list,I,count))
D(TCACT_PARA, F(TCACT_PARA,attr_index,i), F(TCACT_PARA,cattrdata,x))
D(TCACT_INFO, F(TCACT_INFO,carspec,s), F(TCACT_INFO,ptn,i), F(TCACT_INFO,caction,s), F(TCACT_INFO,action_index,i), F(TCACT_INFO,cp_count,i), P(TCACT_INFO,cp_list,cp_count,TCACT_PARA))
D(TCACT_ERR_INFO, F(TCACT_ERR_INFO,caack,i), F(TCACT_ERR_INFO,err_count,i), P(TCACT_ERR_INFO,err_list,err_count,TERR_INFO))
D(TACCESS_INFO, F(TACCESS_INFO,accessmode,i), F(TACCESS_INFO,port_count,i), A(TACCESS_INFO,port_list,I,port_count))
D(TACCESS_ERR_PORT, F(TACCESS_ERR_PORT,port,i), F(TACCESS_ERR_PORT,errcode,i), F(TACCESS_ERR_PORT,errtext,s))
D(TACCESS_ERR_INFO, F(TACCESS_ERR_INFO,caack,i), F(TACCESS_ERR_INFO,err_count,i), P(TACCESS_ERR_INFO,err_list,err_count,TACCESS_ERR_PORT))
D(TPORT_PARA, F(TPORT_PARA,paramname,s), F(TPORT_PARA,pval_fmt,i), F(TPORT_PARA,pval_size,i), V(TPORT_PARA,paramval,pval_fmt,pval_size,NULL,0))
D(TPORT_INFO, F(TPORT_INFO,portaction,s), F(TPORT_INFO,ptn,i), F(TPORT_INFO,pn_count,i), P(TPORT_INFO,pn_list,pn_count,TPORT_PARA))
D(TPORTG_PARA, F(TPORTG_PARA,paramname,s), F(TPORTG_PARA,pval_fmt,i), F(TPORTG_PARA,pval_size,i), V(TPORTG_PARA,paramval,pval_fmt,pval_size,NULL,0))
D(TPORTG_INFO, F(TPORTG_INFO,portgrpaction,s), F(TPORTG_INFO,portgrpname,s), F(TPORTG_INFO,pn_count,i), P(TPORTG_INFO,pn_list,pn_count,TPORTG_PARA))
D(TPACT_CONTENTMAP, F(TPACT_CONTENTMAP,count,i), A(TPACT_CONTENTMAP,slotid,S,count))
D(TPACT_SLOTMAP, F(TPACT_SLOTMAP,count,i), A(TPACT_SLOTMAP,slotmap,I,count))
D(TPACT_PARA, F(TPACT_PARA,attr_index,i), F(TPACT_PARA,attrdata,x))
D(TPACT_INFO, F(TPACT_INFO,action_index,i), F(TPACT_INFO,podid,s), F(TPACT_INFO,ptn,i), F(TPACT_INFO,attr_count,i), P(TPACT_INFO,attr_list,attr_count,TPACT_PARA))
D(TPOD_INFO, F(TPOD_INFO,podid,s), F(TPOD_INFO,capacity,i), F(TPOD_INFO,location,s), F(TPOD_INFO,id_status,i), F(TPOD_INFO,acc_status,i), F(TPOD_INFO,lock_status,i), F(TPOD_INFO,slotmap_status,i), A(TPOD_INFO,slotmap,I,capacity), A(TPOD_INFO,slotid,S,capacity))
D(TSUBST_LOC_HIST, F(TSUBST_LOC_HIST,count,i), A(TSUBST_LOC_HIST,loc,S,count), A(TSUBST_LOC_HIST,time_in,S,count), A(TSUBST_LOC_HIST,time_out,S,count))
D(TSUBST_INFO, F(TSUBST_INFO,substid,s), F(TSUBST_INFO,acquiredID,s), F(TSUBST_INFO,lotID,s), F(TSUBST_INFO,subst_locID,s), F(TSUBST_INFO,subst_source,s), F(TSUBST_INFO,subst_destination,s), F(TSUBST_INFO,batch_locID,s), F(TSUBST_INFO,subst_pos_in_batch,s), F(TSUBST_INFO,substIDstatus,i), F(TSUBST_INFO,material_status,i), F(TSUBST_INFO,subst_proc_state,i), F(TSUBST_INFO,subst_state,i), F(TSUBST_INFO,subst_loc_state,i), F(TSUBST_INFO,subst_usage,i), F(TSUBST_INFO,subst_type,i), E(TSUBST_INFO,hist,TSUBST_LOC_HIST))
D(TRTC_INFO, F(TRTC_INFO,rtcid,s), F(TRTC_INFO,expo_count,i), F(TRTC_INFO,q_time,i), F(TRTC_INFO,id_status,i), F(TRTC_INFO,alloc_status,i), F(TRTC_INFO,location,s), F(TRTC_INFO,rtc_type,s))
D(TRTC_ATTR_INFO, F(TRTC_ATTR_INFO,attrid,s), F(TRTC_ATTR_INFO,attr_index,i), F(TRTC_ATTR_INFO,attrdata,x))
D(TRTC_PLACE_INST_INFO, F(TRTC_PLACE_INST_INFO,ret_id,s), F(TRTC_PLACE_INST_INFO,inst,s))
D(TRTC_REMOVE_INST_INFO, F(TRTC_REMOVE_INST_INFO,ret_id,s), F(TRTC_REMOVE_INST_INFO,inst,s), F(TRTC_REMOVE_INST_INFO,attr_count,i), P(TRTC_REMOVE_INST_INFO,attr_list,attr_count,TRTC_ATTR_INFO))
D(TS3F35_INFO, F(TS3F35_INFO,jobaction,s), F(TS3F35_INFO,podid,s), F(TS3F35_INFO,in_ptn,i), F(TS3F35_INFO,out_ptn,i), F(TS3F35_INFO,attr_count,i), P(TS3F35_INFO,attr_list,attr_count,TRTC_ATTR_INFO), F(TS3F35_INFO,remove_inst_count,i), P(TS3F35_INFO,remove_inst_list,remove_inst_count,TRTC_REMOVE_INST_INFO), F(TS3F35_INFO,place_inst_count,i), P(TS3F35_INFO,place_inst_list,place_inst_count,TRTC_PLACE_INST_INFO))
D(TS3F36_ERR_INFO, F(TS3F36_ERR_INFO,rpmack,i), F(TS3F36_ERR_INFO,err_count,i), P(TS3F36_ERR_INFO,err_list,err_count,TERR_INFO))
D(TPP_INFO, F(TPP_INFO,ppid,s), F(TPP_INFO,name,s), F(TPP_INFO,state,i), F(TPP_INFO,ppbody,s))
D(TPPID_LIST, F(TPPID_LIST,count,i), A(TPPID_LIST,ppid_list,S,count))
D(TPPINQ_INFO, F(TPPINQ_INFO,ppid,s), F(TPPINQ_INFO,length,u))
D(TPP_PVS_LIST, F(TPP_PVS_LIST,ppid,s), F(TPP_PVS_LIST,err_count,i), A(TPP_PVS_LIST,ackc7a_list,I,err_count), A(TPP_PVS_LIST,seqnum_list,I,err_count), A(TPP_PVS_LIST,errw7_list,S,err_count))
D(TFPP_CCODE, F(TFPP_CCODE,ccode_fmt,i), F(TFPP_CCODE,ccode_size,i), F(TFPP_CCODE,max_ccode_size,i), V(TFPP_CCODE,ccode,ccode_fmt,ccode_size,NULL,0), F(TFPP_CCODE,ppara_count,i), P(TFPP_CCODE,ppara_list,ppara_count,TFPP_PPARA))
D(TFPP_PPARA, F(TFPP_PPARA,ppara_fmt,i), F(TFPP_PPARA,ppara_size,i), F(TFPP_PPARA,max_ppara_size,i), V(TFPP_PPARA,ppara,ppara_fmt,ppara_size,NULL,0))
D(TFPP_INFO, F(TFPP_INFO,ppid,s), F(TFPP_INFO,mdln,s), F(TFPP_INFO,softrev,s), F(TFPP_INFO,name,s), F(TFPP_INFO,state,i), F(TFPP_INFO,ccode_count,i), P(TFPP_INFO,ccode_list,ccode_count,TFPP_CCODE))
D(TRCP_PARA, F(TRCP_PARA,rcpparnm,s), F(TRCP_PARA,par_fmt,i), F(TRCP_PARA,par_size,i), V(TRCP_PARA,rcpparval,par_fmt,par_size,NULL,0))
D(TRCP_ATTR, F(TRCP_ATTR,attrid,s), F(TRCP_ATTR,fmt,i), F(TRCP_ATTR,size,i), V(TRCP_ATTR,val,fmt,size,NULL,0))
D(TRCP_INFO, F(TRCP_INFO,rcpspec,s), F(TRCP_INFO,name,s), F(TRCP_INFO,state,i), F(TRCP_INFO,rcpbody,s), F(TRCP_INFO,para_count,i), P(TRCP_INFO,para_list,para_count,TRCP_PARA))
D(TRCP_ERR_INFO, F(TRCP_ERR_INFO,rmack,i), F(TRCP_ERR_INFO,err_count,i), P(TRCP_ERR_INFO,err_list,err_count,TERR_INFO))
D(TRCP_ACT_INFO, F(TRCP_ACT_INFO,rmnsspec,s), F(TRCP_ACT_INFO,rmnscmd,i))
D(TRCP_RENAME_INFO, F(TRCP_RENAME_INFO,rmnsspec,s), F(TRCP_RENAME_INFO,rmnewns,s))
D(TRCP_RETRIEVE_INFO, F(TRCP_RETRIEVE_INFO,rcpspec,s), F(TRCP_RETRIEVE_INFO,seccode,i))
D(TRCP_S15F8_INFO, F(TRCP_S15F8_INFO,rmack,i), F(TRCP_S15F8_INFO,rmspace,u), F(TRCP_S15F8_INFO,err_count,i), P(TRCP_S15F8_INFO,err_list,err_count,TERR_INFO))
D(TRCP_S15F10_INFO, F(TRCP_S15F10_INFO,rmack,i), F(TRCP_S15F10_INFO,rcpstat,i), F(TRCP_S15F10_INFO,rcpver,s), F(TRCP_S15F10_INFO,err_count,i), P(TRCP_S15F10_INFO,err_list,err_count,TERR_INFO))
D(RecipeSectionName, F(RecipeSectionName,rcpsecnm,s), F(RecipeSectionName,attr_count,i), P(RecipeSectionName,attr_list,attr_count,TRCP_PARA))
D(TRCP_S15F18_INFO, F(TRCP_S15F18_INFO,rmack,i), F(TRCP_S15F18_INFO,q_count,i), F(TRCP_S15F18_INFO,r_count,i), F(TRCP_S15F18_INFO,rcpbody,s), R(TRCP_S15F18_INFO,m_secnm,RecipeSectionName), F(TRCP_S15F18_INFO,s_count,i), P(TRCP_S15F18_INFO,secnm_list,s_count,RecipeSectionName), F(TRCP_S15F18_INFO,err_count,i), P(TRCP_S15F18_INFO,err_list,err_count,TERR_INFO))
D(TOBJ_ATTR_INFO, F(TOBJ_ATTR_INFO,attrid,s), F(TOBJ_ATTR_INFO,attr_index,i), F(TOBJ_ATTR_INFO,attrdata,x))
D(TOBJ_INFO, F(TOBJ_INFO,objid,s), F(TOBJ_INFO,objspec,s), F(TOBJ_INFO,objtype,s), F(TOBJ_INFO,attr_count,i), P(TOBJ_INFO,attr_list,attr_count,TOBJ_ATTR_INFO))
D(TOBJ_ERR_INFO, F(TOBJ_ERR_INFO,objack,i), F(TOBJ_ERR_INFO,err_count,i), P(TOBJ_ERR_INFO,err_list,err_count,TERR_INFO))
D(TOBJ_S14_ERR_INFO, F(TOBJ_S14_ERR_INFO,objspec,s), F(TOBJ_S14_ERR_INFO,objack,i), F(TOBJ_S14_ERR_INFO,attr_count,i), P(TOBJ_S14_ERR_INFO,attr_list,attr_count,TOBJ_ATTR_INFO), F(TOBJ_S14_ERR_INFO,err_count,i), P(TOBJ_S14_ERR_INFO,err_list,err_count,TERR_INFO))
D(TATTR_INFO, F(TATTR_INFO,objspec,s), F(TATTR_INFO,objtype,s), F(TATTR_INFO,obj_count,i), A(TATTR_INFO,objid_list,S,obj_count), F(TATTR_INFO,attr_count,i), A(TATTR_INFO,attrid_list,S,attr_count))
D(TCJ_TEXT_INFO, F(TCJ_TEXT_INFO,text_count,i), A(TCJ_TEXT_INFO,text_list,S,text_count))
D(TCTRL_RULE, F(TCTRL_RULE,name,s), F(TCTRL_RULE,fmt,i), F(TCTRL_RULE,asize,i), V(TCTRL_RULE,value,fmt,asize,NULL,0))
D(TOUT_RULE, F(TOUT_RULE,status,i), F(TOUT_RULE,fmt,i), F(TOUT_RULE,asize,i), V(TOUT_RULE,value,fmt,asize,NULL,0))
D(TCTRL_SPEC, F(TCTRL_SPEC,prjobid,s), F(TCTRL_SPEC,ctrl_rule_count,i), P(TCTRL_SPEC,ctrl_rule_list,ctrl_rule_count,TCTRL_RULE), F(TCTRL_SPEC,out_rule_count,i), P(TCTRL_SPEC,out_rule_list,out_rule_count,TOUT_RULE))
D(TMTRL_OUT_SPEC, F(TMTRL_OUT_SPEC,src_carid,s), F(TMTRL_OUT_SPEC,src_slot_count,i), A(TMTRL_OUT_SPEC,src_slot_list,I,src_slot_count), F(TMTRL_OUT_SPEC,dst_carid,s), F(TMTRL_OUT_SPEC,dst_slot_count,i), A(TMTRL_OUT_SPEC,dst_slot_list,I,dst_slot_count))
D(TMTRL_OUT_STAT, F(TMTRL_OUT_STAT,mtrl_status,i), F(TMTRL_OUT_STAT,carid,s), F(TMTRL_OUT_STAT,slot_count,i), A(TMTRL_OUT_STAT,slot_list,I,slot_count))
D(TPAUSE_EVENT, F(TPAUSE_EVENT,ce_count,i), A(TPAUSE_EVENT,ceid_list,I,ce_count))
D(TVOID_LIST, F(TVOID_LIST,void_count,i), F(TVOID_LIST,void_list,x))
D(TCJ_CMD_INFO, F(TCJ_CMD_INFO,ctljobid,s), F(TCJ_CMD_INFO,cmd,i), F(TCJ_CMD_INFO,cp_count,i), F(TCJ_CMD_INFO,cpname,s), F(TCJ_CMD_INFO,cpval_fmt,i), F(TCJ_CMD_INFO,cpval_size,i), V(TCJ_CMD_INFO,cpval,cpval_fmt,cpval_size,NULL,0))
D(TCJ_CMD_ERR_INFO, F(TCJ_CMD_ERR_INFO,acka,i), R(TCJ_CMD_ERR_INFO,err_info,TERR_INFO))
D(TPRJ_INFO, F(TPRJ_INFO,prjobid,s), F(TPRJ_INFO,mf,i), F(TPRJ_INFO,cj_index,i), F(TPRJ_INFO,m_count,i), A(TPRJ_INFO,mid_list,S,m_count), F(TPRJ_INFO,car_count,i), P(TPRJ_INFO,car_list,car_count,TCAR_INFO), F(TPRJ_INFO,prrecipemethod,i), R(TPRJ_INFO,rcp,TRCP_INFO), F(TPRJ_INFO,prprocessstart,i), F(TPRJ_INFO,ceid_count,i), A(TPRJ_INFO,ceid_list,I,ceid_count))
D(TPRJ_LIST, F(TPRJ_LIST,prj_count,i), P(TPRJ_LIST,prj_list,prj_count,TPRJ_INFO))
D(TPRJ_ERR_INFO, F(TPRJ_ERR_INFO,acka,i), F(TPRJ_ERR_INFO,prj_count,i), A(TPRJ_ERR_INFO,prj_list,S,prj_count), F(TPRJ_ERR_INFO,err_count,i), P(TPRJ_ERR_INFO,err_list,err_count,TERR_INFO))
D(TPRJ_DEQ_INFO, F(TPRJ_DEQ_INFO,prj_count,i), A(TPRJ_DEQ_INFO,prj_list,S,prj_count))
D(TPRJ_DEQ_ERR_INFO, F(TPRJ_DEQ_ERR_INFO,acka,i), F(TPRJ_DEQ_ERR_INFO,prj_count,i), A(TPRJ_DEQ_ERR_INFO,prj_list,S,prj_count), F(TPRJ_DEQ_ERR_INFO,err_count,i), P(TPRJ_DEQ_ERR_INFO,err_list,err_count,TERR_INFO))
D(TPRJ_CMD_INFO, F(TPRJ_CMD_INFO,prjobid,s), F(TPRJ_CMD_INFO,cmd,s), F(TPRJ_CMD_INFO,cp_count,i), P(TPRJ_CMD_INFO,cp_list,cp_count,TRCMD_PARA))
D(TPRJ_CMD_ERR_INFO, F(TPRJ_CMD_ERR_INFO,prjobid,s), F(TPRJ_CMD_ERR_INFO,acka,i), F(TPRJ_CMD_ERR_INFO,err_count,i), P(TPRJ_CMD_ERR_INFO,err_list,err_count,TERR_INFO))
D(TPRJ_STATE_LIST, F(TPRJ_STATE_LIST,prj_count,i), A(TPRJ_STATE_LIST,prj_list,S,prj_count), A(TPRJ_STATE_LIST,state_list,I,prj_count))
D(TGSV_PARA, F(TGSV_PARA,spname,s), F(TGSV_PARA,fmt,i), F(TGSV_PARA,size,i), V(TGSV_PARA,spval,fmt,size,NULL,0))
D(TRACT_PARA, F(TRACT_PARA,sp_name,s), F(TRACT_PARA,sp_index,i), F(TRACT_PARA,sp_val,x))
D(TRACT_INFO, F(TRACT_INFO,opid,i), F(TRACT_INFO,objspec,s), F(TRACT_INFO,action,s), F(TRACT_INFO,action_index,i), F(TRACT_INFO,sp_count,i), P(TRACT_INFO,sp_list,sp_count,TRACT_PARA))
D(TRACT_ERR_INFO, F(TRACT_ERR_INFO,svcack,i), F(TRACT_ERR_INFO,linkid,u), F(TRACT_ERR_INFO,sp_count,i), P(TRACT_ERR_INFO,sp_list,sp_count,TRACT_PARA), F(TRACT_ERR_INFO,err_count,i), P(TRACT_ERR_INFO,err_list,err_count,TERR_INFO))
D(TS14F19_INFO, F(TS14F19_INFO,opid,u), F(TS14F19_INFO,objspec,s), F(TS14F19_INFO,svcname,s), F(TS14F19_INFO,sp_count,i), P(TS14F19_INFO,sp_list,sp_count,TGSV_PARA))
D(TS14F20_ERR_INFO, F(TS14F20_ERR_INFO,svcack,i), F(TS14F20_ERR_INFO,linkid,u), F(TS14F20_ERR_INFO,sp_count,i), P(TS14F20_ERR_INFO,sp_list,sp_count,TGSV_PARA), F(TS14F20_ERR_INFO,err_count,i), P(TS14F20_ERR_INFO,err_list,err_count,TERR_INFO))
D(TS14F21_INFO, F(TS14F21_INFO,opid,u), F(TS14F21_INFO,linkid,u), F(TS14F21_INFO,sp_count,i), P(TS14F21_INFO,sp_list,sp_count,TGSV_PARA), F(TS14F21_INFO,svcack,i), F(TS14F21_INFO,err_count,i), P(TS14F21_INFO,err_list,err_count,TERR_INFO))
D(TTERMTEXT_INFO, F(TTERMTEXT_INFO,tid,i), F(TTERMTEXT_INFO,count,i), A(TTERMTEXT_INFO,text_list,S,count))
D(TPRI_PRO_INFO, F(TPRI_PRO_INFO,stream,i), F(TPRI_PRO_INFO,function,i), F(TPRI_PRO_INFO,func,x))
