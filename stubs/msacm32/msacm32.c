/* Stand-in for Windows' msacm32.dll (the Audio Compression Manager) as NAudio's
   AcmMp3FrameDecompressor calls it: one MP3 -> 16-bit PCM stream, converted frame by frame.
   The Windows MP3 codec is not here; the decoding is done by Debian's libmpg123 (package
   libmpg123-0), loaded at run time. */
#include <dlfcn.h>
#include <stdint.h>
#include <stdlib.h>

#define WAVE_FORMAT_PCM 1
#define WAVE_FORMAT_MPEGLAYER3 0x55
#define MMSYSERR_ERROR 1
#define MMSYSERR_INVALHANDLE 5
#define ACMERR_NOTPOSSIBLE 512
#define ACM_STREAMSIZEF_DESTINATION 1
#define ACM_STREAMCONVERTF_START 0x10
#define ACMSTREAMHEADER_STATUSF_DONE 0x10000
#define ACMSTREAMHEADER_STATUSF_PREPARED 0x20000
#define MPG123_ADD_FLAGS 2
#define MPG123_QUIET 0x20
#define MPG123_ENC_SIGNED_16 0xD0
#define MPG123_ERR (-1)
#define MPG123_NEED_MORE (-10)
#define MPG123_NEW_FORMAT (-11)

#pragma pack(push, 1)
typedef struct { uint16_t tag, channels; uint32_t rate, avg; uint16_t align, bits, cb; } WAVEFORMATEX;
#pragma pack(pop)
typedef struct { uint32_t cbStruct, status; uintptr_t user; uint8_t *src; uint32_t srcLength, srcUsed;
                 uintptr_t srcUser; uint8_t *dst; uint32_t dstLength, dstUsed; uintptr_t dstUser;
                 uint32_t reserved[10]; } ACMSTREAMHEADER;

static struct {
    int (*init)(void);
    void *(*create)(const char *, int *);
    int (*param)(void *, int, long, double);
    int (*format_none)(void *);
    int (*format)(void *, long, int, int);
    int (*open_feed)(void *);
    int (*close)(void *);
    int (*decode)(void *, const uint8_t *, size_t, uint8_t *, size_t, size_t *);
    void (*destroy)(void *);
} mpg;

typedef struct { void *mh; WAVEFORMATEX src; } Stream;

static int load_mpg123(void)
{
    if (mpg.decode) return 1;
    void *lib = dlopen("libmpg123.so.0", RTLD_NOW);
    if (!lib) return 0;
    mpg.init = dlsym(lib, "mpg123_init");
    mpg.create = dlsym(lib, "mpg123_new");
    mpg.param = dlsym(lib, "mpg123_param");
    mpg.format_none = dlsym(lib, "mpg123_format_none");
    mpg.format = dlsym(lib, "mpg123_format");
    mpg.open_feed = dlsym(lib, "mpg123_open_feed");
    mpg.close = dlsym(lib, "mpg123_close");
    mpg.destroy = dlsym(lib, "mpg123_delete");
    mpg.init();
    mpg.decode = dlsym(lib, "mpg123_decode"); /* set last: it marks the library as loaded */
    return 1;
}

static void pcm_for(const WAVEFORMATEX *src, WAVEFORMATEX *dst)
{
    dst->tag = WAVE_FORMAT_PCM;
    dst->channels = src->channels;
    dst->rate = src->rate;
    dst->bits = 16;
    dst->align = (uint16_t)(2 * src->channels);
    dst->avg = dst->rate * dst->align;
}

int acmFormatSuggest(void *had, WAVEFORMATEX *src, WAVEFORMATEX *dst, uint32_t size, uint32_t flags)
{
    if (src->tag != WAVE_FORMAT_MPEGLAYER3) return ACMERR_NOTPOSSIBLE;
    pcm_for(src, dst);
    if (size >= sizeof *dst) dst->cb = 0;
    return 0;
}

int acmStreamOpen(Stream **phas, void *had, WAVEFORMATEX *src, WAVEFORMATEX *dst, void *filter,
                  uintptr_t cb, uintptr_t inst, uint32_t flags)
{
    if (src->tag != WAVE_FORMAT_MPEGLAYER3 || dst->tag != WAVE_FORMAT_PCM || dst->bits != 16) return ACMERR_NOTPOSSIBLE;
    if (!load_mpg123()) return MMSYSERR_ERROR;
    Stream *s = calloc(1, sizeof *s);
    s->src = *src;
    s->mh = mpg.create(NULL, NULL);
    mpg.param(s->mh, MPG123_ADD_FLAGS, MPG123_QUIET, 0);
    mpg.format_none(s->mh);
    mpg.format(s->mh, src->rate, src->channels == 1 ? 1 : 2, MPG123_ENC_SIGNED_16);
    mpg.open_feed(s->mh);
    *phas = s;
    return 0;
}

/* Source bytes hold frames at the format's bit rate; each turns into rate * 2 * channels bytes a
   second, plus room for two whole frames of 1152 samples. */
int acmStreamSize(Stream *s, uint32_t input, uint32_t *output, uint32_t flags)
{
    if (!s) return MMSYSERR_INVALHANDLE;
    uint64_t pcm = (uint64_t)s->src.rate * 2 * s->src.channels, mp3 = s->src.avg ? s->src.avg : 1;
    if (flags & ACM_STREAMSIZEF_DESTINATION) *output = (uint32_t)(input * mp3 / pcm);
    else *output = (uint32_t)(input * pcm / mp3 + 2 * 1152 * 2 * s->src.channels);
    return 0;
}

int acmStreamPrepareHeader(Stream *s, ACMSTREAMHEADER *h, uint32_t flags) { h->status |= ACMSTREAMHEADER_STATUSF_PREPARED; return 0; }
int acmStreamUnprepareHeader(Stream *s, ACMSTREAMHEADER *h, uint32_t flags) { h->status &= ~ACMSTREAMHEADER_STATUSF_PREPARED; return 0; }

int acmStreamConvert(Stream *s, ACMSTREAMHEADER *h, uint32_t flags)
{
    if (!s) return MMSYSERR_INVALHANDLE;
    if (flags & ACM_STREAMCONVERTF_START) { /* a new start (also after a seek): the decoder starts afresh */
        mpg.close(s->mh);
        mpg.open_feed(s->mh);
    }
    size_t done = 0, total = 0;
    int r = mpg.decode(s->mh, h->src, h->srcLength, h->dst, h->dstLength, &done);
    total += done;
    while (r != MPG123_NEED_MORE && r != MPG123_ERR && total < h->dstLength && (done > 0 || r == MPG123_NEW_FORMAT)) {
        r = mpg.decode(s->mh, NULL, 0, h->dst + total, h->dstLength - total, &done);
        total += done;
    }
    h->srcUsed = h->srcLength;
    h->dstUsed = (uint32_t)total;
    h->status |= ACMSTREAMHEADER_STATUSF_DONE;
    return 0;
}

int acmStreamClose(Stream *s, uint32_t flags)
{
    if (!s) return MMSYSERR_INVALHANDLE;
    mpg.destroy(s->mh);
    free(s);
    return 0;
}
