/* A plain stand-in for the Windows system DLLs user32, kernel32 and winmm under Mono, with only
 * the six functions UserDefault declares: ShowCursor and GetAsyncKeyState (user32), GetTickCount
 * and Sleep (kernel32), mciSendStringA and sndPlaySoundA (winmm). Nothing is drawn or played:
 * keys are read from the X server named by $DISPLAY, the wave "device" only checks the file, and
 * the MIDI "sequencer" only reads the file's length and runs a clock for the position.
 * Build: cc -shared -fPIC -O2 -o libuserdefault_winapi.so stubs/winapi/winapi.c -lX11 */
#define _POSIX_C_SOURCE 200809L
#include <errno.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>
#include <X11/Xlib.h>
#include <X11/keysym.h>

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;

static uint64_t now_ms(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return (uint64_t)ts.tv_sec * 1000u + (uint64_t)ts.tv_nsec / 1000000u;
}

/* ---- kernel32 ---- */

unsigned int GetTickCount(void) { return (unsigned int)now_ms(); }

void Sleep(unsigned int ms)
{
    struct timespec ts = { (time_t)(ms / 1000), (long)(ms % 1000) * 1000000L };
    while (nanosleep(&ts, &ts) != 0 && errno == EINTR) {}
}

/* ---- user32 ---- */

static int cursor_count = 0;

int ShowCursor(int bShow)
{
    pthread_mutex_lock(&lock);
    int n = bShow ? ++cursor_count : --cursor_count;
    pthread_mutex_unlock(&lock);
    return n;
}

static Display *dpy;
static int dpy_tried;

/* Fills ks[] with the KeySyms that stand for a Windows virtual-key code; returns how many. */
static int vk_keysyms(int vk, KeySym ks[2])
{
    static const KeySym kp[10][2] = {
        { XK_KP_0, XK_KP_Insert }, { XK_KP_1, XK_KP_End }, { XK_KP_2, XK_KP_Down },
        { XK_KP_3, XK_KP_Next }, { XK_KP_4, XK_KP_Left }, { XK_KP_5, XK_KP_Begin },
        { XK_KP_6, XK_KP_Right }, { XK_KP_7, XK_KP_Home }, { XK_KP_8, XK_KP_Up },
        { XK_KP_9, XK_KP_Prior } };
    if (vk >= 'A' && vk <= 'Z') { ks[0] = XK_a + (vk - 'A'); return 1; }
    if (vk >= '0' && vk <= '9') { ks[0] = XK_0 + (vk - '0'); return 1; }
    if (vk >= 0x60 && vk <= 0x69) { ks[0] = kp[vk - 0x60][0]; ks[1] = kp[vk - 0x60][1]; return 2; }
    switch (vk) {
    case 0x0D: ks[0] = XK_Return; ks[1] = XK_KP_Enter; return 2;
    case 0x10: ks[0] = XK_Shift_L; ks[1] = XK_Shift_R; return 2;
    case 0x11: ks[0] = XK_Control_L; ks[1] = XK_Control_R; return 2;
    case 0x12: ks[0] = XK_Alt_L; ks[1] = XK_Alt_R; return 2;
    case 0x1B: ks[0] = XK_Escape; return 1;
    case 0x20: ks[0] = XK_space; return 1;
    case 0x21: ks[0] = XK_Prior; return 1;
    case 0x22: ks[0] = XK_Next; return 1;
    case 0x25: ks[0] = XK_Left; return 1;
    case 0x26: ks[0] = XK_Up; return 1;
    case 0x27: ks[0] = XK_Right; return 1;
    case 0x28: ks[0] = XK_Down; return 1;
    }
    return 0;
}

/* Returns 0x8000 (as a short) while the key is held, 0 otherwise or without an X display. */
short GetAsyncKeyState(int vKey)
{
    KeySym ks[2];
    char keys[32];
    int n = vk_keysyms(vKey, ks), down = 0;
    if (n == 0) return 0;
    pthread_mutex_lock(&lock);
    if (!dpy_tried) { dpy_tried = 1; dpy = XOpenDisplay(NULL); }
    if (dpy) {
        XQueryKeymap(dpy, keys);
        for (int i = 0; i < n && !down; i++) {
            KeyCode kc = XKeysymToKeycode(dpy, ks[i]);
            if (kc && (keys[kc >> 3] & (1 << (kc & 7)))) down = 1;
        }
    }
    pthread_mutex_unlock(&lock);
    return down ? (short)-32768 : 0;
}

/* ---- winmm: wave sounds ---- */

#define SND_MEMORY 0x4

/* Returns 1 for a readable RIFF/WAVE file and for the stop call (NULL name or SND_MEMORY). */
int sndPlaySoundA(const char *name, unsigned int flags)
{
    unsigned char h[12];
    if (!name || (flags & SND_MEMORY)) return 1;
    FILE *f = fopen(name, "rb");
    if (!f) return 0;
    int ok = fread(h, 1, 12, f) == 12 && !memcmp(h, "RIFF", 4) && !memcmp(h + 8, "WAVE", 4);
    fclose(f);
    return ok;
}

/* ---- winmm: MIDI sequencer ---- */

enum { MCIERR_INVALID_DEVICE_NAME = 263, MCIERR_UNRECOGNIZED_KEYWORD = 259,
       MCIERR_UNRECOGNIZED_COMMAND = 261, MCIERR_OUT_OF_MEMORY = 264,
       MCIERR_MISSING_PARAMETER = 273, MCIERR_FILE_NOT_FOUND = 275,
       MCIERR_DUPLICATE_ALIAS = 289, MCIERR_BAD_TIME_FORMAT = 293,
       MCIERR_NO_CLOSING_QUOTE = 294, MCIERR_INVALID_FILE = 296 };

struct tempo { uint64_t tick; uint32_t usq; size_t order; };
struct smf { struct tempo *t; size_t nt, cap; uint64_t end; };

static int read_vlq(const unsigned char **p, const unsigned char *e, uint64_t *v)
{
    *v = 0;
    for (int i = 0; i < 4; i++) {
        if (*p >= e) return 0;
        unsigned char b = *(*p)++;
        *v = (*v << 7) | (b & 0x7F);
        if (!(b & 0x80)) return 1;
    }
    return 0;
}

/* Walks one MTrk chunk: notes its tempo changes and its end tick; 0 if it is cut short. */
static int parse_track(const unsigned char *p, const unsigned char *e, struct smf *s)
{
    uint64_t tick = 0, d, len;
    unsigned char st, running = 0;   /* running status: the last channel message's status byte */
    while (p < e) {
        if (!read_vlq(&p, e, &d) || p >= e) return 0;
        tick += d;
        if (*p & 0x80) st = *p++;
        else if (running) st = running;
        else return 0;
        if (st == 0xFF) {
            if (p >= e) return 0;
            unsigned char type = *p++;
            if (!read_vlq(&p, e, &len) || len > (uint64_t)(e - p)) return 0;
            if (type == 0x51 && len >= 3) {
                if (s->nt == s->cap) {
                    size_t cap = s->cap ? s->cap * 2 : 16;
                    struct tempo *t = realloc(s->t, cap * sizeof *t);
                    if (!t) return 0;
                    s->t = t; s->cap = cap;
                }
                s->t[s->nt].tick = tick;
                s->t[s->nt].usq = ((uint32_t)p[0] << 16) | ((uint32_t)p[1] << 8) | p[2];
                s->t[s->nt].order = s->nt;
                s->nt++;
            }
            p += len;
            if (type == 0x2F) break;
        } else if (st == 0xF0 || st == 0xF7) {
            if (!read_vlq(&p, e, &len) || len > (uint64_t)(e - p)) return 0;
            p += len;
        } else {
            int n = st >= 0xF0 ? (st == 0xF2 ? 2 : st == 0xF1 || st == 0xF3)
                  : ((st & 0xF0) == 0xC0 || (st & 0xF0) == 0xD0) ? 1 : 2;
            if ((uint64_t)(e - p) < (uint64_t)n) return 0;
            p += n;
            if (st < 0xF0) running = st;
        }
    }
    if (tick > s->end) s->end = tick;
    return 1;
}

static int tempo_cmp(const void *a, const void *b)
{
    const struct tempo *x = a, *y = b;
    if (x->tick != y->tick) return x->tick < y->tick ? -1 : 1;
    return x->order < y->order ? -1 : x->order > y->order;
}

/* Reads a Standard MIDI file and gives its duration in ms; returns 0 or an MCI error code. */
static int midi_length(const char *path, long *ms)
{
    FILE *f = fopen(path, "rb");
    if (!f) return MCIERR_FILE_NOT_FOUND;
    unsigned char *buf = NULL;
    size_t n = 0, cap = 0, r;
    do {
        if (n == cap) {                          /* grows to 64 MB at most */
            unsigned char *b = cap < (64u << 20) ? realloc(buf, cap ? cap * 2 : 65536) : NULL;
            if (!b) { free(buf); fclose(f); return MCIERR_OUT_OF_MEMORY; }
            buf = b;
            cap = cap ? cap * 2 : 65536;
        }
        r = fread(buf + n, 1, cap - n, f);
        n += r;
    } while (r > 0);
    fclose(f);
    struct smf s = { NULL, 0, 0, 0 };
    int err = MCIERR_INVALID_FILE, tracks = 0;
    unsigned division = 0;
    if (n >= 14 && !memcmp(buf, "MThd", 4)) {
        uint32_t hl = ((uint32_t)buf[4] << 24) | (buf[5] << 16) | (buf[6] << 8) | buf[7];
        division = (buf[12] << 8) | buf[13];
        size_t pos = 8 + (size_t)hl;
        err = (hl < 6 || division == 0) ? MCIERR_INVALID_FILE : 0;
        while (!err && pos + 8 <= n) {
            const unsigned char *c = buf + pos;
            uint32_t cl = ((uint32_t)c[4] << 24) | (c[5] << 16) | (c[6] << 8) | c[7];
            size_t avail = n - pos - 8, len = cl < avail ? cl : avail;
            if (!memcmp(c, "MTrk", 4)) {
                if (!parse_track(c + 8, c + 8 + len, &s)) err = MCIERR_INVALID_FILE;
                tracks++;
            }
            pos += 8 + len;
        }
        if (!tracks) err = MCIERR_INVALID_FILE;
    }
    free(buf);
    if (!err) {
        double us = 0;
        if (division & 0x8000) {                 /* SMPTE: frames per second times ticks per frame */
            int fps = -(int)(signed char)(division >> 8), tpf = division & 0xFF;
            us = fps > 0 && tpf > 0 ? (double)s.end * 1e6 / ((fps == 29 ? 29.97 : fps) * tpf) : 0;
        } else {
            uint64_t at = 0;
            uint32_t usq = 500000;
            qsort(s.t, s.nt, sizeof *s.t, tempo_cmp);
            for (size_t i = 0; i < s.nt && s.t[i].tick < s.end; i++) {
                us += (double)(s.t[i].tick - at) * usq / division;
                at = s.t[i].tick;
                usq = s.t[i].usq;
            }
            us += (double)(s.end - at) * usq / division;
        }
        *ms = (long)(us / 1000.0 + 0.5);
    }
    free(s.t);
    return err;
}

#define MAX_DEVICES 8
static struct device {
    int used, playing;
    char alias[128];
    long length, pos;   /* ms; pos is where the clock stood at the last play/seek/stop */
    uint64_t started;   /* now_ms() at the last play */
} devices[MAX_DEVICES];

static long dev_position(struct device *d)
{
    if (d->playing) {
        uint64_t p = (uint64_t)d->pos + (now_ms() - d->started);
        if (p >= (uint64_t)d->length) { d->playing = 0; d->pos = d->length; }
        else return (long)p;
    }
    return d->pos;
}

static struct device *find_device(const char *alias)
{
    for (int i = 0; i < MAX_DEVICES; i++)
        if (devices[i].used && !strcasecmp(devices[i].alias, alias)) return &devices[i];
    return NULL;
}

/* Splits the command into words; double quotes group a word with spaces. -1 on a lone quote. */
static int split(char *s, char **w, int max)
{
    int n = 0;
    for (;;) {
        while (*s == ' ' || *s == '\t' || *s == '\r' || *s == '\n') s++;
        if (!*s || n == max) return n;
        if (*s == '"') {
            w[n++] = ++s;
            if (!(s = strchr(s, '"'))) return -1;
        } else {
            w[n++] = s;
            while (*s && *s != ' ' && *s != '\t' && *s != '\r' && *s != '\n') s++;
            if (!*s) return n;
        }
        *s++ = '\0';
    }
}

static int mci(char **w, int n, char *ret, unsigned int retlen)
{
    if (n < 2) return n < 1 ? MCIERR_UNRECOGNIZED_COMMAND : MCIERR_MISSING_PARAMETER;
    const char *cmd = w[0];
    if (!strcasecmp(cmd, "open")) {
        const char *alias = w[1];
        for (int i = 2; i < n; i++)
            if (!strcasecmp(w[i], "alias")) {
                if (i + 1 >= n) return MCIERR_MISSING_PARAMETER;
                alias = w[++i];
            }
        if (strlen(alias) >= sizeof devices[0].alias) return MCIERR_INVALID_DEVICE_NAME;
        if (find_device(alias)) return MCIERR_DUPLICATE_ALIAS;
        struct device *d = NULL;
        for (int i = 0; i < MAX_DEVICES && !d; i++) if (!devices[i].used) d = &devices[i];
        if (!d) return MCIERR_OUT_OF_MEMORY;
        long len;
        int err = midi_length(w[1], &len);
        if (err) return err;
        memset(d, 0, sizeof *d);
        d->used = 1;
        d->length = len;
        strcpy(d->alias, alias);
        return 0;
    }
    struct device *d = find_device(w[1]);
    if (!d) return MCIERR_INVALID_DEVICE_NAME;
    if (!strcasecmp(cmd, "close")) {
        d->used = 0;
    } else if (!strcasecmp(cmd, "set")) {
        if (n >= 5 && !strcasecmp(w[2], "time") && !strcasecmp(w[3], "format"))
            return !strcasecmp(w[4], "milliseconds") ? 0 : MCIERR_BAD_TIME_FORMAT;
        return MCIERR_UNRECOGNIZED_KEYWORD;
    } else if (!strcasecmp(cmd, "seek")) {
        if (n < 4 || strcasecmp(w[2], "to")) return MCIERR_MISSING_PARAMETER;
        long p = strtol(w[3], NULL, 10);
        d->playing = 0;
        d->pos = p < 0 ? 0 : p > d->length ? d->length : p;
    } else if (!strcasecmp(cmd, "play")) {
        if (!d->playing) { d->playing = 1; d->started = now_ms(); }
        dev_position(d);
    } else if (!strcasecmp(cmd, "stop")) {
        d->pos = dev_position(d);
        d->playing = 0;
    } else if (!strcasecmp(cmd, "status")) {
        if (n < 3) return MCIERR_MISSING_PARAMETER;
        char out[32];
        long p = dev_position(d);
        if (!strcasecmp(w[2], "position")) snprintf(out, sizeof out, "%ld", p);
        else if (!strcasecmp(w[2], "length")) snprintf(out, sizeof out, "%ld", d->length);
        else return MCIERR_UNRECOGNIZED_KEYWORD;
        if (ret && retlen) snprintf(ret, retlen, "%s", out);
    } else {
        return MCIERR_UNRECOGNIZED_COMMAND;
    }
    return 0;
}

/* Runs one MCI command string; returns 0 or an MCI error code. */
int mciSendStringA(const char *command, char *ret, unsigned int retlen, int hwndCallback)
{
    char *w[16], *copy = command ? strdup(command) : NULL;
    (void)hwndCallback;
    if (!copy) return MCIERR_UNRECOGNIZED_COMMAND;
    int n = split(copy, w, 16), err;
    pthread_mutex_lock(&lock);
    err = n < 0 ? MCIERR_NO_CLOSING_QUOTE : mci(w, n, ret, retlen);
    pthread_mutex_unlock(&lock);
    free(copy);
    return err;
}
