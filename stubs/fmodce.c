/* Stand-in for fmodce.dll, the FMOD sound library for Windows CE, built as libfmodce.so.
 * It has no sound device and makes no sound: each stream's position runs on a clock, at the
 * speed its channel's frequency gives, with the length read from the MP3 file's frame headers.
 * Only the calls that mixHDJ makes are here. */
#include <pthread.h>
#include <stdio.h>
#include <string.h>
#include <time.h>

#define MAX_STREAMS 16
#define MAX_CHANNELS 32

typedef struct {
    int used, rate, length, length_ms, channel, playing;
    double position, started_ms;
} stream_t;

static stream_t streams[MAX_STREAMS + 1];
static int frequency[MAX_CHANNELS], volume[MAX_CHANNELS], pan[MAX_CHANNELS];
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;

static double now_ms(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec * 1000.0 + ts.tv_nsec / 1e6;
}

static stream_t *get_stream(long handle)
{
    return handle > 0 && handle <= MAX_STREAMS && streams[handle].used ? &streams[handle] : NULL;
}

static int valid_channel(int channel) { return channel >= 0 && channel < MAX_CHANNELS; }

/* Brings a playing stream's position up to now; it stops at 0 or at its end. */
static void advance(stream_t *s)
{
    double t = now_ms(), bytes_per_ms;
    if (!s->playing)
        return;
    bytes_per_ms = s->length_ms > 0 ? (double)s->length / s->length_ms : 0;
    s->position += (t - s->started_ms) * bytes_per_ms * frequency[s->channel] / s->rate;
    s->started_ms = t;
    if (s->position <= 0 && frequency[s->channel] < 0) {
        s->position = 0;
        s->playing = 0;
    } else if (s->position >= s->length) {
        s->position = s->length;
        s->playing = 0;
    }
}

static void advance_channel(int channel)
{
    for (int i = 1; i <= MAX_STREAMS; i++)
        if (streams[i].used && streams[i].playing && streams[i].channel == channel)
            advance(&streams[i]);
}

/* Sums the durations of the MPEG audio frames after an ID3v2 tag; 0 when none is found. */
static int read_mp3(FILE *f, int *rate, double *ms)
{
    static const int bitrates[2][3][15] = {
        {{0, 32, 64, 96, 128, 160, 192, 224, 256, 288, 320, 352, 384, 416, 448},
         {0, 32, 48, 56, 64, 80, 96, 112, 128, 160, 192, 224, 256, 320, 384},
         {0, 32, 40, 48, 56, 64, 80, 96, 112, 128, 160, 192, 224, 256, 320}},
        {{0, 32, 48, 56, 64, 80, 96, 112, 128, 144, 160, 176, 192, 224, 256},
         {0, 8, 16, 24, 32, 40, 48, 56, 64, 80, 96, 112, 128, 144, 160},
         {0, 8, 16, 24, 32, 40, 48, 56, 64, 80, 96, 112, 128, 144, 160}}};
    static const int rates[3] = {44100, 48000, 32000};
    unsigned char h[10];
    long offset = 0;
    int frames = 0;

    if (fread(h, 1, 10, f) == 10 && memcmp(h, "ID3", 3) == 0)
        offset = 10 + ((h[6] & 0x7f) << 21 | (h[7] & 0x7f) << 14 | (h[8] & 0x7f) << 7 | (h[9] & 0x7f))
                 + (h[5] & 0x10 ? 10 : 0);
    *ms = 0;
    while (fseek(f, offset, SEEK_SET) == 0 && fread(h, 1, 4, f) == 4) {
        int version = (h[1] >> 3) & 3, layer = 4 - ((h[1] >> 1) & 3);
        int bitrate_index = h[2] >> 4, rate_index = (h[2] >> 2) & 3, padding = (h[2] >> 1) & 1;
        if (h[0] != 0xff || (h[1] & 0xe0) != 0xe0 || version == 1 || layer == 4 ||
            bitrate_index == 0 || bitrate_index == 15 || rate_index == 3) {
            offset++;
            continue;
        }
        int mpeg1 = version == 3;
        int sample_rate = rates[rate_index] >> (mpeg1 ? 0 : version == 2 ? 1 : 2);
        int bitrate = bitrates[!mpeg1][layer - 1][bitrate_index] * 1000;
        int samples = layer == 1 ? 384 : layer == 3 && !mpeg1 ? 576 : 1152;
        int size = layer == 1 ? (12 * bitrate / sample_rate + padding) * 4
                              : samples / 8 * bitrate / sample_rate + padding;
        *rate = sample_rate;
        *ms += samples * 1000.0 / sample_rate;
        frames++;
        offset += size;
    }
    return frames;
}

int FSOUND_Init(int mixrate, int maxsoftwarechannels, int flags)
{
    for (int c = 0; c < MAX_CHANNELS; c++) {
        frequency[c] = 44100;
        volume[c] = 255;
        pan[c] = 128;
    }
    return 1;
}

int FSOUND_SetBufferSize(int ms) { return 1; }
int FSOUND_Stream_SetBufferSize(int ms) { return 1; }
int FSOUND_SetSpeakerMode(unsigned int mode) { return 1; }

long FSOUND_Stream_Open(const char *name, int mode, int offset, int length)
{
    FILE *f = name ? fopen(name, "rb") : NULL;
    int rate = 0, frames;
    double ms;
    long handle = 0;

    if (!f)
        return 0;
    frames = read_mp3(f, &rate, &ms);
    fseek(f, 0, SEEK_END);
    pthread_mutex_lock(&lock);
    for (long i = 1; i <= MAX_STREAMS && frames > 0 && !handle; i++)
        if (!streams[i].used) {
            streams[i] = (stream_t){1, rate, (int)ftell(f), (int)ms, 0, 0, 0, 0};
            handle = i;
        }
    pthread_mutex_unlock(&lock);
    fclose(f);
    return handle;
}

int FSOUND_Stream_Close(long handle)
{
    pthread_mutex_lock(&lock);
    stream_t *s = get_stream(handle);
    if (s)
        s->used = 0;
    pthread_mutex_unlock(&lock);
    return s != NULL;
}

int FSOUND_Stream_Play(int channel, long handle)
{
    pthread_mutex_lock(&lock);
    stream_t *s = get_stream(handle);
    if (s && valid_channel(channel)) {
        advance(s);
        s->channel = channel;
        s->playing = 1;
        s->started_ms = now_ms();
    }
    pthread_mutex_unlock(&lock);
    return s && valid_channel(channel) ? channel : -1;
}

int FSOUND_Stream_Stop(long handle)
{
    pthread_mutex_lock(&lock);
    stream_t *s = get_stream(handle);
    if (s) {
        advance(s);
        s->playing = 0;
    }
    pthread_mutex_unlock(&lock);
    return s != NULL;
}

int FSOUND_Stream_SetPosition(long handle, int position)
{
    pthread_mutex_lock(&lock);
    stream_t *s = get_stream(handle);
    int ok = s && position >= 0 && position <= s->length;
    if (ok) {
        s->position = position;
        s->started_ms = now_ms();
    }
    pthread_mutex_unlock(&lock);
    return ok;
}

int FSOUND_Stream_GetPosition(long handle)
{
    pthread_mutex_lock(&lock);
    stream_t *s = get_stream(handle);
    if (s)
        advance(s);
    int position = s ? (int)s->position : 0;
    pthread_mutex_unlock(&lock);
    return position;
}

int FSOUND_Stream_GetLength(long handle)
{
    pthread_mutex_lock(&lock);
    stream_t *s = get_stream(handle);
    int length = s ? s->length : 0;
    pthread_mutex_unlock(&lock);
    return length;
}

int FSOUND_Stream_GetLengthMs(long handle)
{
    pthread_mutex_lock(&lock);
    stream_t *s = get_stream(handle);
    int ms = s ? s->length_ms : 0;
    pthread_mutex_unlock(&lock);
    return ms;
}

int FSOUND_Stream_GetTime(long handle)
{
    pthread_mutex_lock(&lock);
    stream_t *s = get_stream(handle);
    if (s)
        advance(s);
    int ms = s && s->length > 0 ? (int)(s->position * s->length_ms / s->length) : 0;
    pthread_mutex_unlock(&lock);
    return ms;
}

int FSOUND_SetFrequency(int channel, int freq)
{
    if (!valid_channel(channel))
        return 0;
    pthread_mutex_lock(&lock);
    advance_channel(channel);
    frequency[channel] = freq;
    pthread_mutex_unlock(&lock);
    return 1;
}

int FSOUND_GetFrequency(int channel) { return valid_channel(channel) ? frequency[channel] : 0; }

int FSOUND_SetVolume(int channel, int vol)
{
    if (!valid_channel(channel))
        return 0;
    volume[channel] = vol;
    return 1;
}

int FSOUND_GetVolume(int channel) { return valid_channel(channel) ? volume[channel] : 0; }

int FSOUND_SetPan(int channel, int value)
{
    if (!valid_channel(channel))
        return 0;
    pan[channel] = value;
    return 1;
}

int FSOUND_GetPan(int channel) { return valid_channel(channel) ? pan[channel] : 0; }
