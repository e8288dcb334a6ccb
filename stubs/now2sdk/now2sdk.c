/*
 * now2sdk.c: a plain stand-in for the native media engine now2sdk.dll, which can't be had here.
 * It draws, captures, plays out and encodes nothing; it answers from what it is given, with
 * libavformat probing media files and a wall clock driving positions. The build compiles it into
 * stubs/now2sdk/now2sdk.dll, found through LD_LIBRARY_PATH=stubs/now2sdk.
 */
#include <libavformat/avformat.h>
#include <libavcodec/avcodec.h>
#include <math.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <time.h>

typedef struct { int setVideoFormat; int width; int height; double fps; int colorSpace; } VideoFormatProps;
typedef struct { int setAudioFormat; int bitsPerSample; int sampleRate; int channels; } AudioFormatProps;

/* A setter or call that the stand-in accepts and ignores. */
#define ACCEPT(name, ...) void now2sdk_##name(__VA_ARGS__) {}
/* A plain object with no state of its own. */
#define PLAIN_OBJECT(part) \
    void *now2sdk_##part##_create(void) { return calloc(1, 1); } \
    void now2sdk_##part##_destroy(void *obj) { free(obj); }

/* ---- shared helpers: text, clock, timecode, probe ---- */

static void put_text(char *buf, int len, const char *text)
{
    if (buf && len > 0) snprintf(buf, (size_t)len, "%s", text ? text : "");
}

static double now_ms(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return t.tv_sec * 1000.0 + t.tv_nsec / 1e6;
}

static void put_timecode(char *buf, int len, double ms, double fps)
{
    int rate = (int)lround(fps > 0 ? fps : 25);
    long frames = (long)floor(ms * rate / 1000.0 + 1e-6);
    long secs = frames / rate;
    char text[64];
    snprintf(text, sizeof text, "%02ld:%02ld:%02ld:%02ld", secs / 3600, secs / 60 % 60, secs % 60, frames % rate);
    put_text(buf, len, text);
}

/* A position that runs from base at rate since a moment, or stands still. */
typedef struct { int status; double base; double since; double rate; } Clock;

static double clock_pos(const Clock *c)
{
    return c->status == 1 ? c->base + (now_ms() - c->since) * c->rate : c->base;
}

/* Moves the clock to pos and gives it a status: 1 runs it from there, others hold it. */
static void clock_run(Clock *c, double pos, int status)
{
    c->base = pos;
    c->since = now_ms();
    c->status = status;
}

typedef struct {
    int ok;
    double duration_ms, fps;
    int width, height, audio_channels;
    int64_t bitrate, audio_bitrate, file_len;
    char video_codec[64], audio_codec[64], container[64];
} Probe;

static int probe(Probe *p, const char *path)
{
    AVFormatContext *ctx = NULL;
    struct stat st;
    memset(p, 0, sizeof *p);
    if (!path || avformat_open_input(&ctx, path, NULL, NULL) < 0) return 0;
    if (avformat_find_stream_info(ctx, NULL) < 0) {
        avformat_close_input(&ctx);
        return 0;
    }
    p->ok = 1;
    if (ctx->duration != AV_NOPTS_VALUE) p->duration_ms = ctx->duration / 1000.0;
    p->bitrate = ctx->bit_rate;
    put_text(p->container, sizeof p->container, ctx->iformat->name);
    for (unsigned i = 0; i < ctx->nb_streams; i++) {
        AVStream *s = ctx->streams[i];
        AVCodecParameters *cp = s->codecpar;
        if (cp->codec_type == AVMEDIA_TYPE_VIDEO && !p->video_codec[0]) {
            if (s->avg_frame_rate.den) p->fps = av_q2d(s->avg_frame_rate);
            p->width = cp->width;
            p->height = cp->height;
            put_text(p->video_codec, sizeof p->video_codec, avcodec_get_name(cp->codec_id));
        } else if (cp->codec_type == AVMEDIA_TYPE_AUDIO && !p->audio_codec[0]) {
            p->audio_bitrate = cp->bit_rate;
            p->audio_channels = cp->ch_layout.nb_channels;
            put_text(p->audio_codec, sizeof p->audio_codec, avcodec_get_name(cp->codec_id));
        }
    }
    if (stat(path, &st) == 0) p->file_len = st.st_size;
    avformat_close_input(&ctx);
    return 1;
}

/* ---- file: a player of one media file ---- */

typedef struct { Probe probe; Clock clock; double in, out; int loop; } File;

/* The position now; reaching the out point wraps to the in point with loop on, else stops there. */
static double file_pos(File *f)
{
    double pos = clock_pos(&f->clock);
    if (f->clock.status == 1 && pos >= f->out) {
        if (f->loop && f->out > f->in) return f->in + fmod(pos - f->in, f->out - f->in);
        f->clock.base = pos = f->out;
        f->clock.status = 0;
    }
    return pos;
}

void *now2sdk_file_create(void)
{
    File *f = calloc(1, sizeof(File));
    f->clock.rate = 1;
    return f;
}

void now2sdk_file_destroy(void *file) { free(file); }

void now2sdk_file_name_set(void *file, const char *filename)
{
    File *f = file;
    probe(&f->probe, filename);
    f->clock.status = 0;
    f->clock.base = f->in = 0;
    f->out = f->probe.duration_ms;
}

ACCEPT(file_set_video_format, void *file, VideoFormatProps props)
ACCEPT(file_set_audio_format, void *file, AudioFormatProps props)

void now2sdk_file_play(void *file)
{
    File *f = file;
    clock_run(&f->clock, file_pos(f), 1);
}

void now2sdk_file_pause(void *file)
{
    File *f = file;
    double pos = file_pos(f);
    if (f->clock.status == 1) clock_run(&f->clock, pos, 2);
}

void now2sdk_file_resume(void *file) { now2sdk_file_play(file); }

void now2sdk_file_stop(void *file)
{
    File *f = file;
    f->clock.status = 0;
    f->clock.base = f->in;
}

void now2sdk_file_status_get(void *file, int *status)
{
    file_pos(file);
    *status = ((File *)file)->clock.status;
}

double now2sdk_file_pos_get(void *file) { return file_pos(file); }

void now2sdk_file_pos_set(void *file, double pos)
{
    File *f = file;
    clock_run(&f->clock, pos, f->clock.status);
}

double now2sdk_file_duration_get(void *file) { return ((File *)file)->probe.duration_ms; }

double now2sdk_file_fps_get(void *file) { return ((File *)file)->probe.fps; }

void now2sdk_file_rate_set(void *file, double rate)
{
    File *f = file;
    double pos = file_pos(f);
    clock_run(&f->clock, pos, f->clock.status);
    f->clock.rate = rate;
}

double now2sdk_file_rate_get(void *file) { return ((File *)file)->clock.rate; }

void now2sdk_file_in_out_set(void *file, double inMs, double outMs)
{
    File *f = file;
    f->in = inMs;
    f->out = outMs;
}

void now2sdk_file_in_out_get(void *file, double *inMs, double *outMs, double *durationMs)
{
    File *f = file;
    *inMs = f->in;
    *outMs = f->out;
    *durationMs = f->probe.duration_ms;
}

void now2sdk_file_timecode_get(void *file, char *buf, int bufLen)
{
    File *f = file;
    put_timecode(buf, bufLen, file_pos(f), f->probe.fps);
}

int now2sdk_file_get_width(void *file) { return ((File *)file)->probe.width; }

int now2sdk_file_get_height(void *file) { return ((File *)file)->probe.height; }

void now2sdk_file_set_props(void *file, const char *key, const char *value)
{
    if (key && strcmp(key, "loop") == 0) ((File *)file)->loop = value && strcmp(value, "true") == 0;
}

/* ---- preview: nothing is drawn ---- */

PLAIN_OBJECT(preview)
ACCEPT(preview_enable, void *preview, void *parentWindowHandle, int audio, int video)
ACCEPT(preview_object, void *preview, void *source)
ACCEPT(preview_set_props, void *preview, const char *key, const char *value)
ACCEPT(preview_set_status, void *preview, const char *status)
ACCEPT(preview_set_name, void *preview, const char *name)
ACCEPT(preview_clear, void *preview)
ACCEPT(preview_set_audio, void *preview, int enable)
ACCEPT(preview_mute, void *preview, int isMute)

/* ---- reader: what the probe found ---- */

void *now2sdk_reader_create(void) { return calloc(1, sizeof(Probe)); }
void now2sdk_reader_destroy(void *reader) { free(reader); }
int now2sdk_reader_open(void *reader, const char *filePath) { return probe(reader, filePath); }
void now2sdk_reader_close(void *reader) { memset(reader, 0, sizeof(Probe)); }
double now2sdk_reader_duration_get(void *reader) { return ((Probe *)reader)->duration_ms; }
double now2sdk_reader_fps_get(void *reader) { return ((Probe *)reader)->fps; }
int now2sdk_reader_width_get(void *reader) { return ((Probe *)reader)->width; }
int now2sdk_reader_height_get(void *reader) { return ((Probe *)reader)->height; }
int64_t now2sdk_reader_file_len_get(void *reader) { return ((Probe *)reader)->file_len; }
void now2sdk_reader_video_codec_get(void *reader, char *buf, int bufLen) { put_text(buf, bufLen, ((Probe *)reader)->video_codec); }
void now2sdk_reader_audio_codec_get(void *reader, char *buf, int bufLen) { put_text(buf, bufLen, ((Probe *)reader)->audio_codec); }
void now2sdk_reader_container_get(void *reader, char *buf, int bufLen) { put_text(buf, bufLen, ((Probe *)reader)->container); }
int64_t now2sdk_reader_bitrate_get(void *reader) { return ((Probe *)reader)->bitrate; }
int64_t now2sdk_reader_audio_bitrate_get(void *reader) { return ((Probe *)reader)->audio_bitrate; }
int now2sdk_reader_audio_channels_get(void *reader) { return ((Probe *)reader)->audio_channels; }
