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

/* ---- license: a licence server stand-in that always refuses ---- */

ACCEPT(license_initialize, const char *licenseData)
int now2sdk_license_is_licensed(const char *moduleName) { return 0; }
void now2sdk_license_get_update_expiration_date(const char *moduleName, char *buf, int bufLen) { put_text(buf, bufLen, ""); }
void now2sdk_license_get_issued_to(const char *moduleName, char *buf, int bufLen) { put_text(buf, bufLen, ""); }

/* ---- live, output: one stand-in device with one channel and a few formats ---- */

static const char *const device_formats[] = { "HD1080 25p", "HD1080 50i", "HD720 50p" };
#define FORMAT_COUNT ((int)(sizeof device_formats / sizeof device_formats[0]))

static void device_name(const char *kind, int index, char *name, int nameLen, char *desc, int descLen)
{
    char text[64];
    snprintf(text, sizeof text, "Stand-in %s", kind);
    put_text(name, nameLen, index == 0 ? text : "");
    put_text(desc, descLen, index == 0 ? "A device of the engine stand-in; it carries no signal" : "");
}

static void channel_name(int deviceIndex, int channelIndex, char *name, int nameLen)
{
    put_text(name, nameLen, deviceIndex == 0 && channelIndex == 0 ? "Channel 1" : "");
}

static void format_name(int deviceIndex, int channelIndex, int formatIndex, char *name, int nameLen)
{
    int known = deviceIndex == 0 && channelIndex == 0 && formatIndex >= 0 && formatIndex < FORMAT_COUNT;
    put_text(name, nameLen, known ? device_formats[formatIndex] : "");
}

#define DEVICE_PART(part, kind) \
    PLAIN_OBJECT(part) \
    void now2sdk_##part##_device_get_count(void *obj, int *count) { *count = 1; } \
    void now2sdk_##part##_device_get_by_index(void *obj, int index, char *name, int nameLen, char *desc, int descLen) \
    { device_name(kind, index, name, nameLen, desc, descLen); } \
    void now2sdk_##part##_device_channel_get_count(void *obj, int deviceIndex, int *count) { *count = deviceIndex == 0; } \
    void now2sdk_##part##_device_channel_get_by_index(void *obj, int deviceIndex, int channelIndex, char *name, int nameLen) \
    { channel_name(deviceIndex, channelIndex, name, nameLen); } \
    void now2sdk_##part##_format_get_count(void *obj, int deviceIndex, int channelIndex, int *count) \
    { *count = deviceIndex == 0 && channelIndex == 0 ? FORMAT_COUNT : 0; } \
    void now2sdk_##part##_format_get_by_index(void *obj, int deviceIndex, int channelIndex, int formatIndex, char *name, int nameLen) \
    { format_name(deviceIndex, channelIndex, formatIndex, name, nameLen); } \
    ACCEPT(part##_device_set, void *obj, int deviceIndex) \
    ACCEPT(part##_device_channel_set, void *obj, int channelIndex) \
    ACCEPT(part##_format_set, void *obj, int formatIndex) \
    ACCEPT(part##_start, void *obj) \
    ACCEPT(part##_stop, void *obj) \
    ACCEPT(part##_set_props, void *obj, const char *key, const char *value)

DEVICE_PART(live, "capture")
ACCEPT(live_set_video_format, void *live, VideoFormatProps props)
ACCEPT(live_set_audio_format, void *live, AudioFormatProps props)

DEVICE_PART(output, "output")
ACCEPT(output_set_source, void *output, void *source)

/* ---- recorder: counts the time recorded; writes no media ---- */

typedef struct { Clock clock; char file[4096]; double fps; } Recorder;

void *now2sdk_recorder_create(void)
{
    Recorder *r = calloc(1, sizeof(Recorder));
    r->clock.rate = 1;
    return r;
}
void now2sdk_recorder_destroy(void *recorder) { free(recorder); }
ACCEPT(recorder_set_source, void *recorder, void *source)
void now2sdk_recorder_file_name_set(void *recorder, const char *filename) { put_text(((Recorder *)recorder)->file, sizeof ((Recorder *)recorder)->file, filename); }

void now2sdk_recorder_start(void *recorder)
{
    Recorder *r = recorder;
    if (r->file[0] && r->clock.status == 0) clock_run(&r->clock, 0, 1);
}

void now2sdk_recorder_pause(void *recorder, int pause)
{
    Recorder *r = recorder;
    if (r->clock.status != 0 && (r->clock.status == 1) == (pause != 0)) clock_run(&r->clock, clock_pos(&r->clock), pause ? 2 : 1);
}

void now2sdk_recorder_stop(void *recorder)
{
    Recorder *r = recorder;
    clock_run(&r->clock, clock_pos(&r->clock), 0);
}

void now2sdk_recorder_status_get(void *recorder, int *status) { *status = ((Recorder *)recorder)->clock.status; }
ACCEPT(recorder_set_props, void *recorder, const char *key, const char *value)
void now2sdk_recorder_set_video_format(void *recorder, VideoFormatProps props) { ((Recorder *)recorder)->fps = props.fps; }
ACCEPT(recorder_set_audio_format, void *recorder, AudioFormatProps props)
ACCEPT(recorder_custom_set, void *recorder, const char *params_str)

void now2sdk_recorder_get_stats(void *recorder, int64_t *fileSizeInBytes, double *durationWrittenMs, int *droppedFrames, int *bufferedFrames, char *timecode, int tcLen)
{
    Recorder *r = recorder;
    struct stat st;
    *durationWrittenMs = clock_pos(&r->clock);
    *fileSizeInBytes = r->file[0] && stat(r->file, &st) == 0 ? st.st_size : 0;
    *droppedFrames = *bufferedFrames = 0;
    put_timecode(timecode, tcLen, *durationWrittenMs, r->fps);
}

/* ---- replay: a recording clock at 25 fps and a position held within it ---- */

#define REPLAY_FPS 25.0

typedef struct { Clock recording; Clock play; int has_path; } Replay;

static double replay_length(Replay *r) { return clock_pos(&r->recording); }

static double replay_clamp(Replay *r, double ms)
{
    double length = replay_length(r);
    return ms < 0 ? 0 : ms > length ? length : ms;
}

static double replay_pos(Replay *r) { return replay_clamp(r, clock_pos(&r->play)); }

static void replay_move(Replay *r, double ms) { clock_run(&r->play, replay_clamp(r, ms), r->play.status); }

void *now2sdk_replay_create(void)
{
    Replay *r = calloc(1, sizeof(Replay));
    r->recording.rate = r->play.rate = 1;
    return r;
}

void now2sdk_replay_destroy(void *rep) { free(rep); }
void now2sdk_replay_set_record_path(void *rep, const char *directory, const char *prefix) { ((Replay *)rep)->has_path = directory && directory[0]; }
ACCEPT(replay_set_export_path, void *rep, const char *directory, const char *prefix)

int now2sdk_replay_start_recording(void *rep)
{
    Replay *r = rep;
    if (!r->has_path) return 0;
    if (r->recording.status != 1) clock_run(&r->recording, replay_length(r), 1);
    return 1;
}

void now2sdk_replay_stop_recording(void *rep) { clock_run(&((Replay *)rep)->recording, replay_length(rep), 0); }

void now2sdk_replay_clear_recording(void *rep)
{
    Replay *r = rep;
    clock_run(&r->recording, 0, 0);
    clock_run(&r->play, 0, 0);
}

void now2sdk_replay_play(void *rep) { clock_run(&((Replay *)rep)->play, replay_pos(rep), 1); }
void now2sdk_replay_pause(void *rep) { clock_run(&((Replay *)rep)->play, replay_pos(rep), 2); }
ACCEPT(replay_set_mode_live, void *rep)
ACCEPT(replay_set_mode_trim, void *rep)

void now2sdk_replay_set_speed(void *rep, double speed)
{
    Replay *r = rep;
    replay_move(r, replay_pos(r));
    r->play.rate = speed;
}

void now2sdk_replay_pos_set(void *rep, int frameIndex) { replay_move(rep, frameIndex * 1000.0 / REPLAY_FPS); }
void now2sdk_replay_pos_set_ms(void *rep, double ms) { replay_move(rep, ms); }

void now2sdk_replay_pos_set_tc(void *rep, const char *tc)
{
    int h, m, s, f;
    if (tc && sscanf(tc, "%d:%d:%d:%d", &h, &m, &s, &f) == 4)
        replay_move(rep, ((h * 60 + m) * 60 + s) * 1000.0 + f * 1000.0 / REPLAY_FPS);
}

static int ms_to_frame(double ms) { return (int)floor(ms * REPLAY_FPS / 1000.0 + 1e-6); }

void now2sdk_replay_step_forward(void *rep, int frames) { replay_move(rep, (ms_to_frame(replay_pos(rep)) + frames) * 1000.0 / REPLAY_FPS); }
void now2sdk_replay_step_backward(void *rep, int frames) { replay_move(rep, (ms_to_frame(replay_pos(rep)) - frames) * 1000.0 / REPLAY_FPS); }
int now2sdk_replay_total_frames_get(void *rep) { return ms_to_frame(replay_length(rep)); }
double now2sdk_replay_duration_get(void *rep) { return replay_length(rep); }
int now2sdk_replay_current_frame_get(void *rep) { return ms_to_frame(replay_pos(rep)); }
double now2sdk_replay_pos_ms_get(void *rep) { return replay_pos(rep); }
void now2sdk_replay_timecode_get(void *rep, char *buf, int bufLen) { put_timecode(buf, bufLen, replay_pos(rep), REPLAY_FPS); }

int now2sdk_replay_export_range(void *rep, int inFrame, int outFrame, const char *outFilePath)
{
    return 0 <= inFrame && inFrame < outFrame && outFrame <= now2sdk_replay_total_frames_get(rep);
}

int now2sdk_replay_export_range_ms(void *rep, double inMs, double outMs, const char *outFilePath)
{
    return 0 <= inMs && inMs < outMs && outMs <= replay_length(rep);
}

/* ---- stream, stream play: no network traffic ---- */

typedef struct { int status; int has_url; int has_source; } Stream;

void *now2sdk_stream_create(void) { return calloc(1, sizeof(Stream)); }
void now2sdk_stream_destroy(void *str) { free(str); }
void now2sdk_stream_url_set(void *str, const char *url) { ((Stream *)str)->has_url = url && url[0]; }
ACCEPT(stream_key_set, void *str, const char *key)
void now2sdk_stream_object(void *str, void *source) { ((Stream *)str)->has_source = source != NULL; }
ACCEPT(stream_set_props, void *str, const char *key, const char *value)

int now2sdk_stream_start(void *str)
{
    Stream *s = str;
    if (s->has_url && s->has_source) s->status = 1;
    return s->status == 1;
}

void now2sdk_stream_stop(void *str) { ((Stream *)str)->status = 0; }
void now2sdk_stream_status_get(void *str, int *status) { *status = ((Stream *)str)->status; }

void *now2sdk_streamplay_create(void) { return calloc(1, sizeof(Stream)); }
void now2sdk_streamplay_destroy(void *sp) { free(sp); }
void now2sdk_streamplay_url_set(void *sp, const char *url) { now2sdk_stream_url_set(sp, url); }
void now2sdk_streamplay_play(void *sp) { if (((Stream *)sp)->has_url) ((Stream *)sp)->status = 1; }
void now2sdk_streamplay_stop(void *sp) { ((Stream *)sp)->status = 0; }
void now2sdk_streamplay_status_get(void *sp, int *status) { *status = ((Stream *)sp)->status; }
ACCEPT(streamplay_set_props, void *sp, const char *key, const char *value)

/* ---- convert: checks what it is given; writes no media ---- */

typedef struct { int status; int has_path; int inputs; double progress; } Convert;

void *now2sdk_convert_create(void) { return calloc(1, sizeof(Convert)); }
void now2sdk_convert_destroy(void *conv) { free(conv); }
void now2sdk_convert_set_file_path(void *conv, const char *filePath) { ((Convert *)conv)->has_path = filePath && filePath[0]; }
void now2sdk_convert_add_input_file(void *conv, const char *filePath) { if (filePath && filePath[0]) ((Convert *)conv)->inputs++; }
void now2sdk_convert_clear_input_files(void *conv) { ((Convert *)conv)->inputs = 0; }

int now2sdk_convert_start(void *conv)
{
    Convert *c = conv;
    int ok = c->has_path && c->inputs > 0;
    c->status = 0;
    c->progress = ok ? 100 : 0;
    return ok;
}

void now2sdk_convert_stop(void *conv) { ((Convert *)conv)->status = 0; }
void now2sdk_convert_status_get(void *conv, int *status) { *status = ((Convert *)conv)->status; }
double now2sdk_convert_progress_get(void *conv) { return ((Convert *)conv)->progress; }
ACCEPT(convert_set_props, void *conv, const char *key, const char *value)

/* ---- mixer, switcher, multiview: nothing is drawn ---- */

PLAIN_OBJECT(mixer)
ACCEPT(mixer_add_layer, void *mixer, const char *layerId, void *source)
ACCEPT(mixer_remove_layer, void *mixer, const char *layerId)
ACCEPT(mixer_set_layer_pos, void *mixer, const char *layerId, float x, float y)
ACCEPT(mixer_set_layer_size, void *mixer, const char *layerId, float w, float h)
ACCEPT(mixer_set_layer_alpha, void *mixer, const char *layerId, int alpha)
ACCEPT(mixer_set_layer_visible, void *mixer, const char *layerId, int visible)
ACCEPT(mixer_set_layer_z_index, void *mixer, const char *layerId, int zIndex)
ACCEPT(mixer_set_layer_audio, void *mixer, const char *layerId, int audioEnabled, int gain)
ACCEPT(mixer_set_video_format, void *mixer, VideoFormatProps props)
ACCEPT(mixer_add_dsk, void *mixer, const char *layerId, void *fillSource, void *keySource)
ACCEPT(mixer_add_image, void *mixer, const char *layerId, const char *filePath)
ACCEPT(mixer_set_layer_border_radius, void *mixer, const char *layerId, int radiusPercent)

PLAIN_OBJECT(switcher)
ACCEPT(switcher_set_preview, void *switcher, void *source)
ACCEPT(switcher_set_program, void *switcher, void *source)
ACCEPT(switcher_cut, void *switcher)
ACCEPT(switcher_fade, void *switcher, int durationMs)
ACCEPT(switcher_wipe, void *switcher, int durationMs, int wipeType)
ACCEPT(switcher_set_cg, void *switcher, void *cgSource)
ACCEPT(switcher_set_props, void *switcher, const char *key, const char *value)

PLAIN_OBJECT(multiview)
ACCEPT(multiview_setup_grid, void *mv, int orientation, int baseCount)
ACCEPT(multiview_set_pvw_source, void *mv, void *source)
ACCEPT(multiview_set_pgm_source, void *mv, void *source)
ACCEPT(multiview_set_grid_pos, void *mv, void *source, int row, int col, int size, const char *name)
ACCEPT(multiview_remove_grid_pos, void *mv, int row, int col)
ACCEPT(multiview_set_grid_pgm, void *mv, int row, int col)
ACCEPT(multiview_set_grid_pvw, void *mv, int row, int col)
ACCEPT(multiview_clear_tally, void *mv, int row, int col)
ACCEPT(multiview_set_grid_name, void *mv, int row, int col, const char *name)

/* ---- signal: a colour or a readable image ---- */

static int readable(const char *path)
{
    FILE *f = path && path[0] ? fopen(path, "rb") : NULL;
    if (f) fclose(f);
    return f != NULL;
}

typedef struct { int has_color; char image[4096]; } Signal;

void *now2sdk_signal_create(void) { return calloc(1, sizeof(Signal)); }
void now2sdk_signal_destroy(void *sig) { free(sig); }
void now2sdk_signal_set_color(void *sig, const char *hex) { ((Signal *)sig)->has_color = hex && hex[0]; }
void now2sdk_signal_set_image(void *sig, const char *path) { put_text(((Signal *)sig)->image, sizeof ((Signal *)sig)->image, path); }
int now2sdk_signal_start(void *sig) { return ((Signal *)sig)->has_color || readable(((Signal *)sig)->image); }
ACCEPT(signal_stop, void *sig)

/* ---- stinger: a probed clip that plays once for its length ---- */

typedef struct { Probe probe; double started; int status; } Stinger;

void *now2sdk_stinger_create(void) { return calloc(1, sizeof(Stinger)); }
void now2sdk_stinger_destroy(void *st) { free(st); }

int now2sdk_stinger_load(void *st, const char *path, int targetWidth, int targetHeight, double fps)
{
    ((Stinger *)st)->status = 0;
    return probe(&((Stinger *)st)->probe, path);
}

void now2sdk_stinger_clear(void *st) { memset(st, 0, sizeof(Stinger)); }

void now2sdk_stinger_play_once(void *st)
{
    Stinger *s = st;
    s->status = s->probe.ok;
    s->started = now_ms();
}

void now2sdk_stinger_stop(void *st) { ((Stinger *)st)->status = 0; }

void now2sdk_stinger_status_get(void *st, int *status)
{
    Stinger *s = st;
    if (s->status == 1 && now_ms() - s->started >= s->probe.duration_ms) s->status = 0;
    *status = s->status;
}

/* ---- animation: a template is a readable JSON file ---- */

PLAIN_OBJECT(animation)
int now2sdk_animation_load_template(void *anim, int layerId, const char *jsonPath) { return readable(jsonPath); }
ACCEPT(animation_update, void *anim, int layerId, const char *key, const char *value)
ACCEPT(animation_update_image, void *anim, int layerId, const char *assetId, const char *imagePath)
ACCEPT(animation_update_color, void *anim, int layerId, const char *layerName, const char *hexColor1, const char *hexColor2, const char *propertyName)
ACCEPT(animation_add_marker, void *anim, int layerId, const char *name, int frame)
ACCEPT(animation_play, void *anim, int layerId)
ACCEPT(animation_stop, void *anim, int layerId)
ACCEPT(animation_close, void *anim, int layerId)

/* ---- character: keeps the text of the XML file it loads ---- */

typedef struct { char *xml; size_t size; } Character;

void *now2sdk_character_create(void) { return calloc(1, sizeof(Character)); }

void now2sdk_character_destroy(void *ch)
{
    free(((Character *)ch)->xml);
    free(ch);
}

void now2sdk_character_load_from_xml(void *ch, const char *filePath)
{
    Character *c = ch;
    FILE *f = filePath ? fopen(filePath, "rb") : NULL;
    free(c->xml);
    c->xml = NULL;
    c->size = 0;
    if (!f) return;
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    rewind(f);
    c->xml = malloc(size > 0 ? (size_t)size : 1);
    c->size = fread(c->xml, 1, size > 0 ? (size_t)size : 0, f);
    fclose(f);
}

void now2sdk_character_save_to_xml(void *ch, const char *filePath)
{
    Character *c = ch;
    FILE *f = filePath ? fopen(filePath, "wb") : NULL;
    if (!f) return;
    if (c->size) fwrite(c->xml, 1, c->size, f);
    fclose(f);
}

ACCEPT(character_show_item, void *ch, const char *idOrGroup, int show)
ACCEPT(character_remove, void *ch, const char *id)
ACCEPT(character_force_update, void *ch)
