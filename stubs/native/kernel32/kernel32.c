/*
 * Stand-in for kernel32.dll (Windows), which Mono cannot load: the event and mutex calls the
 * programs declare, and RtlMoveMemory, the export their CopyMemory declarations bind to.
 * Events are pthread based. A named mutex is a lock file /tmp/<name>.lock
 * held with flock while a handle to it is open (closing it or the process ending frees it);
 * ownership is not kept, the programs only test whether the name already exists.
 * Built by stubs/Stubs.targets as libkernel32.so, which also writes ObdeLia.dll.config mapping
 * kernel32.dll to it (Mono's own dllmap sends kernel32.dll to the runtime, which has CopyMemory).
 * The programs' own RtlMoveMemory declarations go to the runtime too, which finds the symbol here
 * once ObdeLia has loaded this library (their start-up mutex).
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <errno.h>
#include <fcntl.h>
#include <unistd.h>
#include <time.h>
#include <pthread.h>
#include <sys/file.h>

#define WAIT_OBJECT_0		0
#define WAIT_TIMEOUT		0x102
#define WAIT_FAILED		0xFFFFFFFF
#define INFINITE		0xFFFFFFFF
#define ERROR_ALREADY_EXISTS	183

struct handle {
	int is_event;
	int fd;
	int manual, state;
	pthread_mutex_t lock;
	pthread_cond_t cond;
};

static __thread int last_error;

int GetLastError(void)
{
	return last_error;
}

void *CreateMutex(void *attr, int own, const char *name)
{
	struct handle *h = calloc(1, sizeof *h);
	char path[4096];

	last_error = 0;
	snprintf(path, sizeof path, "/tmp/%s.lock", name);
	h->fd = open(path, O_RDWR | O_CREAT | O_CLOEXEC, 0666);
	if (flock(h->fd, LOCK_EX | LOCK_NB) != 0)
		last_error = ERROR_ALREADY_EXISTS;
	flock(h->fd, LOCK_SH);
	return h;
}

void ReleaseMutex(void *h)
{
}

void *CreateEvent(int security, int man_reset, int init_state, void *evt_name)
{
	struct handle *h = calloc(1, sizeof *h);
	pthread_condattr_t ca;

	h->is_event = 1;
	h->manual = man_reset;
	h->state = init_state;
	pthread_mutex_init(&h->lock, NULL);
	pthread_condattr_init(&ca);
	pthread_condattr_setclock(&ca, CLOCK_MONOTONIC);
	pthread_cond_init(&h->cond, &ca);
	pthread_condattr_destroy(&ca);
	return h;
}

static int set_state(struct handle *h, int state)
{
	pthread_mutex_lock(&h->lock);
	h->state = state;
	if (state)
		pthread_cond_broadcast(&h->cond);
	pthread_mutex_unlock(&h->lock);
	return 1;
}

int SetEvent(struct handle *h)
{
	return set_state(h, 1);
}

int ResetEvent(struct handle *h)
{
	return set_state(h, 0);
}

uint32_t WaitForSingleObject(struct handle *h, uint32_t t)
{
	uint32_t ms = t;
	struct timespec end;
	uint32_t ret;
	int rc = 0;

	if (!h->is_event)
		return WAIT_FAILED;
	clock_gettime(CLOCK_MONOTONIC, &end);
	end.tv_sec += ms / 1000;
	end.tv_nsec += (ms % 1000) * 1000000L;
	if (end.tv_nsec >= 1000000000L) {
		end.tv_sec++;
		end.tv_nsec -= 1000000000L;
	}
	pthread_mutex_lock(&h->lock);
	while (!h->state && rc != ETIMEDOUT)
		rc = ms == INFINITE ? pthread_cond_wait(&h->cond, &h->lock)
				    : pthread_cond_timedwait(&h->cond, &h->lock, &end);
	ret = h->state ? WAIT_OBJECT_0 : WAIT_TIMEOUT;
	if (h->state && !h->manual)
		h->state = 0;
	pthread_mutex_unlock(&h->lock);
	return ret;
}

int CloseHandle(struct handle *h)
{
	if (h->is_event) {
		pthread_cond_destroy(&h->cond);
		pthread_mutex_destroy(&h->lock);
	} else
		close(h->fd);
	free(h);
	return 1;
}

void RtlMoveMemory(void *dest, const void *src, size_t n)
{
	memmove(dest, src, n);
}
