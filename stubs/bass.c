/* Stand-in for bass.dll, the Windows audio library that Audio.cs calls; Mono loads it as
 * libbass.so. There is no sound device here, so it plays nothing, but it keeps the books:
 * a handle is non-zero only for a readable file, a channel's length is the file's size in
 * bytes and its position moves on at RATE bytes a second from play until it reaches that
 * length. Each play and stop is written to standard error with the file's name. */
#include <stdio.h>
#include <string.h>
#include <time.h>

#define RATE 16000
#define SLOTS 64

typedef struct {
    int used, sample, max, playing;
    long length, position;
    double started;
    char file[1024];
} slot;

static slot slots[SLOTS];

static double now(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec + ts.tv_nsec / 1e9;
}

static slot *get(long h)
{
    return h > 0 && h <= SLOTS && slots[h - 1].used ? &slots[h - 1] : NULL;
}

static long position(slot *s)
{
    if (s->playing) {
        s->position = (long)((now() - s->started) * RATE);
        if (s->position >= s->length) {
            s->position = s->length;
            s->playing = 0;
        }
    }
    return s->position;
}

static long add(const char *file, long length, int sample, int max)
{
    for (int i = 0; i < SLOTS; i++)
        if (!slots[i].used) {
            slot *s = &slots[i];
            memset(s, 0, sizeof *s);
            s->used = 1;
            s->sample = sample;
            s->max = max;
            s->length = length;
            snprintf(s->file, sizeof s->file, "%s", file);
            return i + 1;
        }
    return 0;
}

/* Windows paths come as written: '\' becomes '/'. */
static long open_file(const char *path, int max)
{
    char file[1024];
    snprintf(file, sizeof file, "%s", path);
    for (char *c = file; *c; c++)
        if (*c == '\\') *c = '/';
    FILE *f = fopen(file, "rb");
    if (!f) return 0;
    long length = fseek(f, 0, SEEK_END) == 0 ? ftell(f) : -1;
    fclose(f);
    return length < 0 ? 0 : add(file, length, 0, max);
}

static void stop(slot *s)
{
    if (s->playing) fprintf(stderr, "bass stub: stop %s\n", s->file);
    s->playing = 0;
}

int BASS_Init(int device, unsigned freq, unsigned flags, void *win, unsigned clsid) { return 1; }

int BASS_Free(void)
{
    for (int i = 0; i < SLOTS; i++) {
        stop(&slots[i]);
        slots[i].used = 0;
    }
    return 1;
}

int BASS_SetVolume(float volume) { return volume >= 0 && volume <= 1; }

long BASS_StreamCreateFile(int mem, const char *file, unsigned offset, unsigned offsethigh,
                           unsigned length, unsigned lengthhigh, unsigned flags)
{
    return open_file(file, 0);
}

long BASS_SampleLoad(int mem, const char *file, unsigned offset, unsigned offsethigh,
                     unsigned length, unsigned max, unsigned flags)
{
    return open_file(file, max);
}

/* A channel of a sample: a finished one is used again, else a new one up to the sample's max. */
long BASS_SampleGetChannel(long handle, int onlynew)
{
    slot *s = get(handle);
    if (!s || s->sample) return 0;
    int count = 0;
    for (int i = 0; i < SLOTS; i++)
        if (slots[i].used && slots[i].sample == handle) {
            position(&slots[i]);
            if (!onlynew && !slots[i].playing) return i + 1;
            count++;
        }
    return count < s->max ? add(s->file, s->length, (int)handle, 0) : 0;
}

int BASS_ChannelPlay(long handle, int restart)
{
    slot *s = get(handle);
    if (!s) return 0;
    s->playing = 1;
    s->started = now();
    s->position = 0;
    fprintf(stderr, "bass stub: play %s\n", s->file);
    return 1;
}

int BASS_ChannelStop(long handle)
{
    slot *s = get(handle);
    if (!s) return 0;
    stop(s);
    return 1;
}

int BASS_ChannelGetLength(long handle, int mode)
{
    slot *s = get(handle);
    return s ? (int)s->length : -1;
}

int BASS_ChannelGetPosition(long handle, int mode)
{
    slot *s = get(handle);
    return s ? (int)position(s) : -1;
}

int BASS_StreamFree(long handle)
{
    slot *s = get(handle);
    if (!s || s->sample || s->max) return 0;
    stop(s);
    s->used = 0;
    return 1;
}

/* Frees a sample and stops and frees its channels. */
int BASS_SampleFree(long handle)
{
    slot *s = get(handle);
    if (!s || s->sample) return 0;
    for (int i = 0; i < SLOTS; i++)
        if (slots[i].used && slots[i].sample == handle) {
            stop(&slots[i]);
            slots[i].used = 0;
        }
    s->used = 0;
    return 1;
}
