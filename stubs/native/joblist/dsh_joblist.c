/*
 * Stand-in for dsh_joblist.dll, the host's job schedule library (JOB_* entry points of
 * 003_PrinoRix/src/job_list.cs). It reads a plain text schedule of its own format, one job a
 * line (the format is described at the top of stubs/data/dshgemlib-64/cnf/JobSche.txt), and
 * answers every JOB_* query from what it read. Windows paths map under $DSHGEM_ROOT.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define MAX_JOB   32
#define MAX_PARA  16
#define MAX_SLOT  25
#define LEN       64

typedef struct {
	char carid[LEN], rcpid[LEN], prjid[LEN], cjid[LEN], usage[LEN], location[LEN], rcpbody[LEN];
	int para_count;
	char para_name[MAX_PARA][LEN], para_value[MAX_PARA][LEN];
	int slot_first, slot_last;
	char mid[LEN], subst[LEN];
} job_t;

static job_t jobs[MAX_JOB];
static int job_count = 0;

/* "c:\dshgemlib-64\cnf\x" or "\dshgemlib-64\cnf\x" -> "$DSHGEM_ROOT/dshgemlib-64/cnf/x" */
static void map_path(const char *win, char *out, size_t size)
{
	const char *root = getenv("DSHGEM_ROOT");
	char *p;
	if (win[0] && win[1] == ':') win += 2;
	snprintf(out, size, "%s/%s", root ? root : ".", win[0] == '\\' || win[0] == '/' ? win + 1 : win);
	for (p = out; *p; p++)
		if (*p == '\\') *p = '/';
}

static int put(char *buf, const char *s)
{
	if (buf) strcpy(buf, s);
	return 0;
}

static int parse_paras(job_t *j, char *s)
{
	char *tok, *eq, *save;
	if (strcmp(s, "-") == 0) return 0;
	for (tok = strtok_r(s, ",", &save); tok; tok = strtok_r(NULL, ",", &save)) {
		if (j->para_count >= MAX_PARA || (eq = strchr(tok, '=')) == NULL) return -1;
		*eq = 0;
		snprintf(j->para_name[j->para_count], LEN, "%s", tok);
		snprintf(j->para_value[j->para_count], LEN, "%s", eq + 1);
		j->para_count++;
	}
	return 0;
}

int JOB_setup_job_list(int eqid, const char *file, char *errstr)
{
	char path[1024], line[1024], paras[512], slots[256];
	FILE *fp;
	int n = 0, lineno = 0;
	job_t *j;

	map_path(file, path, sizeof path);
	job_count = 0;
	if (errstr) errstr[0] = 0;
	if ((fp = fopen(path, "r")) == NULL) {
		if (errstr) snprintf(errstr, 128, "cannot open %.100s", path);
		return -1;
	}
	while (fgets(line, sizeof line, fp)) {
		lineno++;
		if (line[strspn(line, " \t\r\n")] == 0 || line[strspn(line, " \t")] == '#') continue;
		if (n >= MAX_JOB) break;
		j = &jobs[n];
		memset(j, 0, sizeof *j);
		if (sscanf(line, "%63s %63s %63s %63s %63s %63s %63s %511s %255s",
				j->carid, j->rcpid, j->prjid, j->cjid, j->usage, j->location, j->rcpbody, paras, slots) != 9
			|| parse_paras(j, paras) < 0
			|| sscanf(slots, "%d-%d:%63[^:]:%63s", &j->slot_first, &j->slot_last, j->mid, j->subst) != 4
			|| j->slot_first < 1 || j->slot_last > MAX_SLOT || j->slot_first > j->slot_last) {
			fclose(fp);
			if (errstr) snprintf(errstr, 128, "%.90s line %d: bad job line", path, lineno);
			return -1;
		}
		n++;
	}
	fclose(fp);
	job_count = n;
	return 0;
}

int JOB_set_info_on_engine(int flag)
{
	return job_count;
}

int JOB_src_job_index(const char *carid)
{
	int i;
	for (i = 0; i < job_count; i++)
		if (strcmp(jobs[i].carid, carid) == 0) return i;
	return -1;
}

#define GETTER(name, field) \
int JOB_get_##name(int index, char *buf) \
{ \
	if (index < 0 || index >= job_count) return -1; \
	return put(buf, jobs[index].field); \
}
GETTER(carid, carid)
GETTER(rcpid, rcpid)
GETTER(rcpbody, rcpbody)
GETTER(prjid, prjid)
GETTER(cjid, cjid)
GETTER(usage, usage)
GETTER(location, location)

int JOB_get_rcp_para_count(int index)
{
	if (index < 0 || index >= job_count) return -1;
	return jobs[index].para_count;
}

int JOB_get_rcp_para(int index, int para_index, char *name, char *value)
{
	if (index < 0 || index >= job_count || para_index < 0 || para_index >= jobs[index].para_count) return -1;
	put(name, jobs[index].para_name[para_index]);
	return put(value, jobs[index].para_value[para_index]);
}

/* slot_index 0..24 is slot id 1..25; slots outside the job's range are empty */
int JOB_get_slot_info(int index, int slot_index, int *slotid, char *mid, char *substid, char *location)
{
	job_t *j;
	int id = slot_index + 1;
	char sub[LEN + 8];
	if (index < 0 || index >= job_count || slot_index < 0 || slot_index >= MAX_SLOT) return -1;
	j = &jobs[index];
	*slotid = id;
	if (id < j->slot_first || id > j->slot_last) {
		put(mid, "");
		put(substid, "");
		return put(location, "");
	}
	snprintf(sub, sizeof sub, "%s%02d", j->subst, id);
	put(mid, j->mid);
	put(substid, sub);
	return put(location, j->location);
}
