/* Stand-in for the waveIn/waveOut part of Windows' winmm.dll, as NAudio's WaveInEvent and
   WaveOutEvent call it (event callback mode). There is no sound card here: the stand-in device
   runs one thread per open handle, paced by the clock at the format's byte rate. Input fills each
   queued buffer with a 440 Hz tone (16-bit PCM); output consumes each written buffer. A finished
   buffer gets WHDR_DONE and the open's event is set. Under Mono that event is no Win32 handle, so it
   is set through Mono's own System.Threading.NativeEventCalls.SetEvent_internal. */
#include <dlfcn.h>
#include <math.h>
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

#define WHDR_DONE 1
#define WHDR_PREPARED 2
#define WHDR_INQUEUE 0x10
#define CALLBACK_TYPEMASK 0x70000
#define CALLBACK_EVENT 0x50000
#define MMSYSERR_INVALHANDLE 5
#define WAVERR_BADFORMAT 32

#pragma pack(push, 1)
typedef struct { uint16_t tag, channels; uint32_t rate, avg; uint16_t align, bits, cb; } WAVEFORMATEX;
#pragma pack(pop)
typedef struct wavehdr { char *data; uint32_t length, recorded; uintptr_t user; uint32_t flags, loops;
                         struct wavehdr *next; uintptr_t reserved; } WAVEHDR;

typedef struct {
    int input, running, paused, quit;
    intptr_t event;
    WAVEFORMATEX fmt;
    WAVEHDR *head;
    double phase;
    pthread_t thread;
    pthread_mutex_t mu;
    pthread_cond_t cv;
} Device;

typedef void *(*fn_p)(void);
typedef int (*fn_bool)(void);
typedef void *(*fn_pp)(void *);
typedef void *(*fn_class)(void *, const char *, const char *);
typedef void *(*fn_method)(void *, const char *, int);
typedef void *(*fn_invoke)(void *, void *, void **, void **);
typedef void (*fn_manage)(void *, int (*)(void *));
typedef void *(*fn_safe_enter)(void **);
typedef void (*fn_safe_exit)(void *, void **);

static void *set_event_method(void)
{
    fn_p corlib = (fn_p)dlsym(RTLD_DEFAULT, "mono_get_corlib");
    fn_class cls = (fn_class)dlsym(RTLD_DEFAULT, "mono_class_from_name");
    fn_method meth = (fn_method)dlsym(RTLD_DEFAULT, "mono_class_get_method_from_name");
    if (!corlib || !cls || !meth) return NULL;
    return meth(cls(corlib(), "System.Threading", "NativeEventCalls"), "SetEvent_internal", 1);
}

static int no_wait(void *thread) { return 0; }

static void *device_thread(void *arg)
{
    Device *d = arg;
    fn_p root = (fn_p)dlsym(RTLD_DEFAULT, "mono_get_root_domain");
    fn_pp attach = (fn_pp)dlsym(RTLD_DEFAULT, "mono_thread_attach");
    fn_pp detach = (fn_pp)dlsym(RTLD_DEFAULT, "mono_thread_detach");
    fn_invoke invoke = (fn_invoke)dlsym(RTLD_DEFAULT, "mono_runtime_invoke");
    fn_manage manage = (fn_manage)dlsym(RTLD_DEFAULT, "mono_thread_set_manage_callback");
    fn_safe_enter safe_enter = (fn_safe_enter)dlsym(RTLD_DEFAULT, "mono_threads_enter_gc_safe_region");
    fn_safe_exit safe_exit = (fn_safe_exit)dlsym(RTLD_DEFAULT, "mono_threads_exit_gc_safe_region");
    fn_bool down = (fn_bool)dlsym(RTLD_DEFAULT, "mono_runtime_is_shutting_down");
    void *mt = (root && attach && detach && invoke && manage && safe_enter && safe_exit) ? attach(root()) : NULL;
    void *setev = mt ? set_event_method() : NULL, *stack, *safe = NULL;
    if (mt) {
        /* At exit Mono first waits for the threads that its manage callback wants waited for (not this
           one), then aborts every thread and waits for it to end: this one ends by itself once Mono is
           shutting down, as Windows ends the driver's threads with the process. Outside the call that
           sets the event the thread counts as in native code, so the GC never waits for it. */
        manage(mt, no_wait);
        safe = safe_enter(&stack);
    }

    pthread_mutex_lock(&d->mu);
    while (!d->quit && !(down && down())) {
        WAVEHDR *h = (d->running && !d->paused) ? d->head : NULL;
        /* The buffer takes as long as its bytes last at the format's rate; with none to fill, the
           thread looks again after 100 ms whether Mono is shutting down. */
        long ms = !h ? 100 : d->fmt.avg ? (long)((uint64_t)h->length * 1000 / d->fmt.avg) : 0;
        struct timespec until;
        clock_gettime(CLOCK_REALTIME, &until);
        until.tv_sec += ms / 1000;
        until.tv_nsec += (ms % 1000) * 1000000L;
        if (until.tv_nsec >= 1000000000L) { until.tv_sec++; until.tv_nsec -= 1000000000L; }
        if (!h) { pthread_cond_timedwait(&d->cv, &d->mu, &until); continue; }
        while (!d->quit && d->head == h && d->running && !d->paused &&
               pthread_cond_timedwait(&d->cv, &d->mu, &until) == 0) { }
        if (d->quit || d->head != h || !d->running || d->paused) continue;
        if (d->input) {
            int16_t *s = (int16_t *)h->data;
            uint32_t frames = h->length / d->fmt.align;
            for (uint32_t i = 0; i < frames; i++) {
                int16_t v = (int16_t)(0.3 * 32767 * sin(d->phase));
                d->phase += 2 * M_PI * 440.0 / d->fmt.rate;
                for (int c = 0; c < d->fmt.channels; c++) *s++ = v;
            }
            h->recorded = frames * d->fmt.align;
        }
        d->head = h->next;
        h->next = NULL;
        h->flags = (h->flags | WHDR_DONE) & ~WHDR_INQUEUE;
        if (setev && d->event) {
            void *args[1] = { &d->event }, *exc; /* the abort at exit comes back as exc */
            safe_exit(safe, &stack);
            invoke(setev, NULL, args, &exc);
            safe = safe_enter(&stack);
        }
    }
    pthread_mutex_unlock(&d->mu);
    if (mt) {
        safe_exit(safe, &stack);
        detach(mt);
    }
    return NULL;
}

static int dev_open(Device **ph, WAVEFORMATEX *fmt, intptr_t callback, uint32_t flags, int input)
{
    if (input && (fmt->tag != 1 || fmt->bits != 16)) return WAVERR_BADFORMAT;
    Device *d = calloc(1, sizeof *d);
    d->input = input;
    d->fmt = *fmt;
    d->event = (flags & CALLBACK_TYPEMASK) == CALLBACK_EVENT ? callback : 0;
    d->running = !input; /* output plays as soon as buffers are written; input waits for waveInStart */
    pthread_mutex_init(&d->mu, NULL);
    pthread_cond_init(&d->cv, NULL);
    pthread_create(&d->thread, NULL, device_thread, d);
    *ph = d;
    return 0;
}

static int dev_set(Device *d, int running, int paused)
{
    if (!d) return MMSYSERR_INVALHANDLE;
    pthread_mutex_lock(&d->mu);
    if (running >= 0) d->running = running;
    if (paused >= 0) d->paused = paused;
    pthread_cond_broadcast(&d->cv);
    pthread_mutex_unlock(&d->mu);
    return 0;
}

/* Reset: every queued buffer is handed back as done. */
static int dev_reset(Device *d, int running)
{
    if (!d) return MMSYSERR_INVALHANDLE;
    pthread_mutex_lock(&d->mu);
    for (WAVEHDR *h = d->head, *n; h; h = n) {
        n = h->next;
        h->next = NULL;
        h->flags = (h->flags | WHDR_DONE) & ~WHDR_INQUEUE;
    }
    d->head = NULL;
    d->running = running;
    d->paused = 0;
    pthread_cond_broadcast(&d->cv);
    pthread_mutex_unlock(&d->mu);
    return 0;
}

static int dev_queue(Device *d, WAVEHDR *h)
{
    if (!d) return MMSYSERR_INVALHANDLE;
    pthread_mutex_lock(&d->mu);
    h->flags = (h->flags & ~WHDR_DONE) | WHDR_INQUEUE;
    h->next = NULL;
    h->recorded = 0;
    WAVEHDR **p = &d->head;
    while (*p) p = &(*p)->next;
    *p = h;
    pthread_cond_broadcast(&d->cv);
    pthread_mutex_unlock(&d->mu);
    return 0;
}

static int dev_close(Device *d)
{
    if (!d) return MMSYSERR_INVALHANDLE;
    pthread_mutex_lock(&d->mu);
    d->quit = 1;
    pthread_cond_broadcast(&d->cv);
    pthread_mutex_unlock(&d->mu);
    pthread_join(d->thread, NULL);
    pthread_mutex_destroy(&d->mu);
    pthread_cond_destroy(&d->cv);
    free(d);
    return 0;
}

static int prepare(WAVEHDR *h) { h->flags |= WHDR_PREPARED; return 0; }
static int unprepare(WAVEHDR *h) { h->flags &= ~WHDR_PREPARED; return 0; }

int waveInOpen(Device **ph, intptr_t dev, WAVEFORMATEX *fmt, intptr_t cb, intptr_t inst, uint32_t flags) { return dev_open(ph, fmt, cb, flags, 1); }
int waveInPrepareHeader(Device *d, WAVEHDR *h, int size) { return prepare(h); }
int waveInUnprepareHeader(Device *d, WAVEHDR *h, int size) { return unprepare(h); }
int waveInAddBuffer(Device *d, WAVEHDR *h, int size) { return dev_queue(d, h); }
int waveInStart(Device *d) { return dev_set(d, 1, -1); }
int waveInStop(Device *d) { return dev_set(d, 0, -1); }
int waveInReset(Device *d) { return dev_reset(d, 0); }
int waveInClose(Device *d) { return dev_close(d); }

int waveOutOpen(Device **ph, intptr_t dev, WAVEFORMATEX *fmt, intptr_t cb, intptr_t inst, uint32_t flags) { return dev_open(ph, fmt, cb, flags, 0); }
int waveOutPrepareHeader(Device *d, WAVEHDR *h, int size) { return prepare(h); }
int waveOutUnprepareHeader(Device *d, WAVEHDR *h, int size) { return unprepare(h); }
int waveOutWrite(Device *d, WAVEHDR *h, int size) { return dev_queue(d, h); }
int waveOutPause(Device *d) { return dev_set(d, -1, 1); }
int waveOutRestart(Device *d) { return dev_set(d, -1, 0); }
int waveOutReset(Device *d) { return dev_reset(d, 1); }
int waveOutClose(Device *d) { return dev_close(d); }
