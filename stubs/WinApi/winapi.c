/* Stand-in for the Windows-only calls the program reaches:
 *  - user32 mouse_event, SetCursorPos: a real fake mouse input through the X server's XTest extension
 *    (libX11/libXtst loaded with dlopen, so neither is needed to build); without them it does
 *    nothing.
 *  - winmm mciSendStringA: a plain stand-in for the MCI media player (a whole playback device).
 *    It keeps the devices the commands open (alias, file, mode, position by the clock, volume)
 *    and reads a WAV file's length from its header, but sends no sound to a speaker.
 *  - user32 WindowFromPoint, EnumChildWindows, GetAncestor, GetWindowTextA, GetClassNameA, IsWindowVisible:
 *    real window finding over the X server (libX11 loaded with dlopen).
 *  - user32 LockWindowUpdate: a plain stand-in; X11 has no such lock, the window keeps redrawing.
 *  - kernel32 LoadLibraryA, GetProcAddress, FreeLibrary: a user's own library loaded with dlopen. */
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>

int LockWindowUpdate(int hwnd) { return 1; }
void *LoadLibraryA(const char *path) { return dlopen(path, RTLD_NOW); }
void *GetProcAddress(void *h, const char *name) { return h ? dlsym(h, name) : NULL; }
int FreeLibrary(void *h) { return h && dlclose(h) == 0; }

/* ---------- mouse_event over XTest ---------- */
typedef void *(*XOpenDisplay_t)(const char *);
typedef int (*XFlush_t)(void *);
typedef int (*XDisplayWH_t)(void *, int);
typedef int (*FakeButton_t)(void *, unsigned, int, unsigned long);
typedef int (*FakeRel_t)(void *, int, int, unsigned long);
typedef int (*FakeMotion_t)(void *, int, int, int, unsigned long);

static void *dpy;
static XFlush_t xFlush;
static XDisplayWH_t xWidth, xHeight;
static FakeButton_t fakeButton;
static FakeRel_t fakeRel;
static FakeMotion_t fakeMotion;

static int x_init(void)
{
    if (dpy) return 1;
    void *x11 = dlopen("libX11.so.6", RTLD_NOW | RTLD_GLOBAL);
    void *xtst = dlopen("libXtst.so.6", RTLD_NOW);
    if (!x11 || !xtst) return 0;
    XOpenDisplay_t open = (XOpenDisplay_t)dlsym(x11, "XOpenDisplay");
    xFlush = (XFlush_t)dlsym(x11, "XFlush");
    xWidth = (XDisplayWH_t)dlsym(x11, "XDisplayWidth");
    xHeight = (XDisplayWH_t)dlsym(x11, "XDisplayHeight");
    fakeButton = (FakeButton_t)dlsym(xtst, "XTestFakeButtonEvent");
    fakeRel = (FakeRel_t)dlsym(xtst, "XTestFakeRelativeMotionEvent");
    fakeMotion = (FakeMotion_t)dlsym(xtst, "XTestFakeMotionEvent");
    if (!open || !xFlush || !fakeButton || !fakeRel || !fakeMotion || !xWidth || !xHeight) return 0;
    dpy = open(NULL);
    return dpy != NULL;
}

/* dwFlags: MOVE 1, LEFTDOWN 2, LEFTUP 4, RIGHTDOWN 8, RIGHTUP 16, MIDDLEDOWN 32, MIDDLEUP 64,
 * WHEEL 0x800 (dwData in 120ths of a notch, up when positive), ABSOLUTE 0x8000 (0..65535). */
void mouse_event(int dwFlags, int dx, int dy, int dwData, int dwExtraInfo)
{
    if (!x_init()) return;
    if (dwFlags & 1) {
        if (dwFlags & 0x8000)
            fakeMotion(dpy, -1, (int)((long)dx * xWidth(dpy, 0) / 65536),
                       (int)((long)dy * xHeight(dpy, 0) / 65536), 0);
        else
            fakeRel(dpy, dx, dy, 0);
    }
    static const int bit[6] = {2, 4, 8, 16, 32, 64}, button[6] = {1, 1, 3, 3, 2, 2};
    for (int i = 0; i < 6; i++)
        if (dwFlags & bit[i]) fakeButton(dpy, button[i], i % 2 == 0, 0);
    if (dwFlags & 0x800) {
        int n = abs(dwData) / 120, b = dwData > 0 ? 4 : 5;
        for (int i = 0; i < n; i++) {
            fakeButton(dpy, b, 1, 0);
            fakeButton(dpy, b, 0, 0);
        }
    }
    xFlush(dpy);
}

/* Screen coordinates in pixels; nonzero when the pointer was moved. */
int SetCursorPos(int x, int y)
{
    if (!x_init()) return 0;
    fakeMotion(dpy, -1, x, y, 0);
    xFlush(dpy);
    return 1;
}

/* ---------- mciSendStringA stand-in ---------- */
#define MCIERR_INVALID_DEVICE_NAME 263
#define MCIERR_UNRECOGNIZED_COMMAND 261
#define MCIERR_FILE_NOT_FOUND 275
#define MCIERR_MISSING_PARAMETER 273
#define MAXDEV 32

typedef struct {
    char alias[64];
    long length;  /* ms, from the WAV header; 0 when unknown */
    long base;    /* position at start or at the last pause/seek, ms */
    double start; /* clock when playing began */
    int mode;     /* 0 stopped, 1 playing, 2 paused */
    int repeat, volume;
} Dev;
static Dev devs[MAXDEV];

static double now_ms(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return t.tv_sec * 1000.0 + t.tv_nsec / 1e6;
}

static long wav_length(FILE *f)
{
    unsigned char h[12], c[8];
    unsigned rate = 0;
    if (fread(h, 1, 12, f) != 12 || memcmp(h, "RIFF", 4) || memcmp(h + 8, "WAVE", 4)) return 0;
    while (fread(c, 1, 8, f) == 8) {
        unsigned len = c[4] | c[5] << 8 | c[6] << 16 | (unsigned)c[7] << 24;
        if (!memcmp(c, "fmt ", 4)) {
            unsigned char fmt[16];
            if (len < 16 || fread(fmt, 1, 16, f) != 16) return 0;
            rate = fmt[8] | fmt[9] << 8 | fmt[10] << 16 | (unsigned)fmt[11] << 24; /* bytes/s */
            fseek(f, len - 16 + (len & 1), SEEK_CUR);
        } else if (!memcmp(c, "data", 4)) {
            return rate ? (long)(len * 1000.0 / rate) : 0;
        } else {
            fseek(f, len + (len & 1), SEEK_CUR);
        }
    }
    return 0;
}

static long position(Dev *d)
{
    long p = d->base;
    if (d->mode == 1) p += (long)(now_ms() - d->start);
    if (d->length > 0 && p >= d->length) {
        if (d->repeat) return p % d->length;
        d->mode = 0;
        d->base = d->length;
        return d->length;
    }
    return p;
}

static Dev *find(const char *alias)
{
    for (int i = 0; i < MAXDEV; i++)
        if (devs[i].alias[0] && !strcasecmp(devs[i].alias, alias)) return &devs[i];
    return NULL;
}

static int reply(char *ret, int n, const char *s)
{
    if (ret && n > 0) snprintf(ret, n, "%s", s);
    return 0;
}

int mciSendStringA(const char *cmd, char *ret, int retLen, int hwnd)
{
    char verb[32] = "", name[512] = "", w1[32] = "", w2[32] = "", num[64] = "";
    if (ret && retLen > 0) ret[0] = 0;
    if (sscanf(cmd, "%31s", verb) != 1) return MCIERR_UNRECOGNIZED_COMMAND;
    const char *rest = cmd + strspn(cmd, " ") + strlen(verb);
    if (!strcasecmp(verb, "open")) {
        char alias[64] = "";
        rest += strspn(rest, " ");
        if (*rest == '"') {
            const char *e = strchr(rest + 1, '"');
            if (!e) return MCIERR_MISSING_PARAMETER;
            snprintf(name, sizeof name, "%.*s", (int)(e - rest - 1), rest + 1);
            rest = e + 1;
        } else if (sscanf(rest, "%511s", name) == 1) {
            rest += strlen(name);
        }
        const char *a = strstr(rest, "alias ");
        if (a) sscanf(a + 6, "%63s", alias);
        if (!alias[0]) snprintf(alias, sizeof alias, "%s", name);
        FILE *f = fopen(name, "rb");
        if (!f) return MCIERR_FILE_NOT_FOUND;
        Dev *d = find(alias);
        for (int i = 0; !d && i < MAXDEV; i++)
            if (!devs[i].alias[0]) d = &devs[i];
        if (!d) { fclose(f); return MCIERR_INVALID_DEVICE_NAME; }
        memset(d, 0, sizeof *d);
        snprintf(d->alias, sizeof d->alias, "%s", alias);
        d->length = wav_length(f);
        d->volume = 1000;
        fclose(f);
        return 0;
    }
    if (sscanf(rest, "%511s %31s %31s %63s", name, w1, w2, num) < 1) return MCIERR_MISSING_PARAMETER;
    Dev *d = find(name);
    if (!d) return MCIERR_INVALID_DEVICE_NAME;
    long p = position(d);
    if (!strcasecmp(verb, "play")) {
        if (d->mode == 0 && d->length > 0 && p >= d->length) p = 0;
        d->base = p; d->start = now_ms(); d->mode = 1;
        d->repeat = !strcasecmp(w1, "repeat");
    } else if (!strcasecmp(verb, "pause")) {
        if (d->mode == 1) { d->base = p; d->mode = 2; }
    } else if (!strcasecmp(verb, "resume")) {
        if (d->mode == 2) { d->start = now_ms(); d->mode = 1; }
    } else if (!strcasecmp(verb, "stop")) {
        d->base = p; d->mode = 0;
    } else if (!strcasecmp(verb, "close")) {
        d->alias[0] = 0;
    } else if (!strcasecmp(verb, "seek") || !strcasecmp(verb, "step")) {
        if (!w2[0]) return MCIERR_MISSING_PARAMETER;
        long v = atol(w2);
        p = !strcasecmp(verb, "seek") ? (!strcasecmp(w2, "start") ? 0 : v) : p + v;
        if (p < 0) p = 0;
        if (d->length > 0 && p > d->length) p = d->length;
        d->base = p; d->start = now_ms();
        if (d->mode == 1 && !strcasecmp(verb, "seek")) d->mode = 0;
    } else if (!strcasecmp(verb, "status")) {
        char s[64];
        if (!strcasecmp(w1, "position")) snprintf(s, sizeof s, "%ld", p);
        else if (!strcasecmp(w1, "length")) snprintf(s, sizeof s, "%ld", d->length);
        else if (!strcasecmp(w1, "mode")) snprintf(s, sizeof s, "%s", d->mode == 1 ? "playing" : d->mode == 2 ? "paused" : "stopped");
        else if (!strcasecmp(w1, "volume")) snprintf(s, sizeof s, "%d", d->volume);
        else return MCIERR_UNRECOGNIZED_COMMAND;
        return reply(ret, retLen, s);
    } else if (!strcasecmp(verb, "setaudio")) {
        if (strcasecmp(w1, "volume") || !num[0]) return MCIERR_MISSING_PARAMETER;
        int v = atoi(num);
        d->volume = v < 0 ? 0 : v > 1000 ? 1000 : v;
    } else {
        return MCIERR_UNRECOGNIZED_COMMAND;
    }
    return 0;
}

/* ---------- window finding over the X server (the 窗口捕获 window) ----------
 * A window handle is the X window id. WindowFromPoint descends from the root to the deepest
 * mapped window under the screen point; EnumChildWindows calls back for each child of a window
 * (XQueryTree order), stopping when the callback returns 0; the title is WM_NAME and the class
 * WM_CLASS's class part; a window is visible when it is viewable. Without an X server they find
 * nothing. */
typedef int (*XTranslate_t)(void *, unsigned long, unsigned long, int, int, int *, int *, unsigned long *);
typedef int (*XQueryTree_t)(void *, unsigned long, unsigned long *, unsigned long *, unsigned long **, unsigned *);
typedef int (*XFetchName_t)(void *, unsigned long, char **);
typedef int (*XFree_t)(void *);
typedef unsigned long (*XRoot_t)(void *);
typedef struct { char *res_name, *res_class; } ClassHint;
typedef int (*XGetClassHint_t)(void *, unsigned long, ClassHint *);
typedef int (*XGetAttr_t)(void *, unsigned long, void *);

static void *x11sym(const char *name)
{
    static void *x11;
    if (!x11) x11 = dlopen("libX11.so.6", RTLD_NOW | RTLD_GLOBAL);
    return x11 ? dlsym(x11, name) : NULL;
}

/* A display of its own, so that window finding needs no XTest. */
static void *wdisplay(void)
{
    static void *d;
    XOpenDisplay_t open = (XOpenDisplay_t)x11sym("XOpenDisplay");
    if (!d && open) d = open(NULL);
    return d;
}

void *WindowFromPoint(int x, int y)
{
    void *wd = wdisplay();
    XRoot_t root = (XRoot_t)x11sym("XDefaultRootWindow");
    XTranslate_t tr = (XTranslate_t)x11sym("XTranslateCoordinates");
    if (!wd || !root || !tr) return NULL;
    unsigned long r = root(wd), w = r, child = 0;
    int cx, cy;
    while (tr(wd, r, w, x, y, &cx, &cy, &child) && child) w = child;
    return (void *)w;
}

int EnumChildWindows(void *hWndParent, int (*cb)(void *, void *), void *lParam)
{
    void *wd = wdisplay();
    XQueryTree_t qt = (XQueryTree_t)x11sym("XQueryTree");
    XFree_t xfree = (XFree_t)x11sym("XFree");
    if (!wd || !qt || !xfree || !hWndParent) return 0;
    unsigned long rootw, parent, *kids = NULL;
    unsigned n = 0;
    if (!qt(wd, (unsigned long)hWndParent, &rootw, &parent, &kids, &n)) return 0;
    for (unsigned i = 0; i < n; i++)
        if (!cb((void *)kids[i], lParam)) break;
    if (kids) xfree(kids);
    return 1;
}

/* GetAncestor with GA_PARENT (the only flag the program passes): the X parent of the window. */
void *GetAncestor(void *hWnd, unsigned gaFlags)
{
    void *wd = wdisplay();
    XQueryTree_t qt = (XQueryTree_t)x11sym("XQueryTree");
    XFree_t xfree = (XFree_t)x11sym("XFree");
    if (!wd || !qt || !xfree || !hWnd) return NULL;
    unsigned long rootw, parent = 0, *kids = NULL;
    unsigned n = 0;
    if (!qt(wd, (unsigned long)hWnd, &rootw, &parent, &kids, &n)) return NULL;
    if (kids) xfree(kids);
    return (void *)parent;
}

static int copy_out(char *dst, int n, const char *s)
{
    if (!dst || n <= 0) return 0;
    int len = s ? (int)strlen(s) : 0;
    if (len > n - 1) len = n - 1;
    if (len > 0) memcpy(dst, s, len);
    dst[len] = 0;
    return len;
}

int GetWindowTextA(void *hWnd, char *lpString, int nMaxCount)
{
    void *wd = wdisplay();
    XFetchName_t fetch = (XFetchName_t)x11sym("XFetchName");
    XFree_t xfree = (XFree_t)x11sym("XFree");
    char *name = NULL;
    if (!wd || !fetch || !hWnd || !fetch(wd, (unsigned long)hWnd, &name)) return copy_out(lpString, nMaxCount, "");
    int len = copy_out(lpString, nMaxCount, name);
    xfree(name);
    return len;
}

int GetClassNameA(void *hWnd, char *lpClassName, int nMaxCount)
{
    void *wd = wdisplay();
    XGetClassHint_t hint = (XGetClassHint_t)x11sym("XGetClassHint");
    XFree_t xfree = (XFree_t)x11sym("XFree");
    ClassHint h = { NULL, NULL };
    if (!wd || !hint || !hWnd || !hint(wd, (unsigned long)hWnd, &h)) return copy_out(lpClassName, nMaxCount, "");
    int len = copy_out(lpClassName, nMaxCount, h.res_class);
    if (h.res_name) xfree(h.res_name);
    if (h.res_class) xfree(h.res_class);
    return len;
}

int IsWindowVisible(void *hWnd)
{
    void *wd = wdisplay();
    XGetAttr_t attr = (XGetAttr_t)x11sym("XGetWindowAttributes");
    /* Xlib's XWindowAttributes up to map_state (IsViewable = 2); the whole is under 256 bytes. */
    union { char raw[256]; long align; } a;
    if (!wd || !attr || !hWnd || !attr(wd, (unsigned long)hWnd, &a)) return 0;
    struct wa { int x, y, width, height, border_width, depth; void *visual; unsigned long root;
        int c_class, bit_gravity, win_gravity, backing_store; unsigned long backing_planes, backing_pixel;
        int save_under; unsigned long colormap; int map_installed, map_state; };
    return ((struct wa *)&a)->map_state == 2;
}
