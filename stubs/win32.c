/* Stand-in for the Win32 DLLs that the code declares (Kernel32.dll/kernel32, User32.dll/user32.dll, Advapi32.dll,
 * Shell32.dll, ewfapi.dll (Enhanced Write Filter) and susi.dll (the board's GPIO driver)), for Mono on Linux.
 * One library, made available under each of those names on LD_LIBRARY_PATH by stubs/env.sh. Only the functions
 * the code calls are here. Requests to the system (shell launch, reboot, write-filter, GPIO, display, computer
 * name, screen saver) print one line on stderr saying what was asked and answer success; the rest does the work:
 * RtlMoveMemory copies, FlushFileBuffers syncs, GetComputerName and GetDriveTypeA look at this machine and
 * $WINDRIVES, the private-profile calls read and write the INI file; SetLocalTime records the clock it was asked
 * for (GetLocalTime reads it); the low-level mouse hook is handed the left-button presses on the X display.
 * The registry here holds no keys. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>
#include <sys/stat.h>
#include <time.h>
#include <dlfcn.h>
#include <pthread.h>

#define SAY(...) (fprintf(stderr, __VA_ARGS__), fputc('\n', stderr), fflush(stderr))
static const char *s(const char *p) { return p ? p : ""; }

/* kernel32 */
int GetCurrentProcess(void) { return -1; }
int CloseHandle(int h) { (void)h; return 1; }
int FlushFileBuffers(int fd) { return fsync(fd) == 0; }
void RtlMoveMemory(void *d, const void *src, long n) { memmove(d, src, (size_t)n); }
int SetComputerName(const char *name) { SAY("SetComputerName %s", s(name)); return 1; }
int GetComputerName(char *buf, int *size) {
    char h[256] = "";
    gethostname(h, sizeof h - 1);
    if ((int)strlen(h) >= *size) return 0;
    strcpy(buf, h); *size = (int)strlen(h); return 1;
}
/* "E:\" -> 1 no such drive, 3 fixed (C:, D:), 2 removable (any other letter present under $WINDRIVES) */
int GetDriveTypeA(const char *root) {
    char p[4096]; struct stat st; const char *w = getenv("WINDRIVES");
    if (!root || !root[0] || !w) return 1;
    char l = root[0] & ~32;
    snprintf(p, sizeof p, "%s/%c", w, l);
    if (stat(p, &st) != 0) return 1;
    return (l == 'C' || l == 'D') ? 3 : 2;
}
/* The local clock: SetLocalTime records what was asked and keeps it as an offset to this machine's clock, which
 * GetLocalTime adds. SYSTEMTIME: year, month, day of week, day, hour, minute, second, milliseconds. */
static time_t clock_offset;
void GetLocalTime(unsigned short st[8]) {
    time_t t = time(NULL) + clock_offset; struct tm tm; localtime_r(&t, &tm);
    st[0] = tm.tm_year + 1900; st[1] = tm.tm_mon + 1; st[2] = tm.tm_wday; st[3] = tm.tm_mday;
    st[4] = tm.tm_hour; st[5] = tm.tm_min; st[6] = tm.tm_sec; st[7] = 0;
}
int SetLocalTime(const unsigned short st[8]) {
    struct tm tm = { .tm_year = st[0] - 1900, .tm_mon = st[1] - 1, .tm_mday = st[3], .tm_hour = st[4], .tm_min = st[5], .tm_sec = st[6], .tm_isdst = -1 };
    time_t t = mktime(&tm);
    if (t == (time_t)-1 || st[1] < 1 || st[1] > 12 || st[3] < 1 || st[3] > 31 || st[4] > 23 || st[5] > 59 || st[6] > 59) return 0;
    clock_offset = t - time(NULL);
    SAY("SetLocalTime %04u-%02u-%02u %02u:%02u:%02u", st[0], st[1], st[3], st[4], st[5], st[6]); return 1;
}
void *GetModuleHandleW(void *name) { (void)name; return (void *)1; }
/* Private-profile (INI) files: [section] lines and key=value lines */
unsigned GetPrivateProfileStringA(const char *sec, const char *key, const char *def, char *out, unsigned n, const char *file) {
    char line[1024], want[256]; int in = 0; FILE *f = fopen(s(file), "r");
    snprintf(out, (size_t)n, "%s", s(def));
    snprintf(want, sizeof want, "[%s]", s(sec));
    while (f && fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = 0;
        if (line[0] == '[') { in = strcasecmp(line, want) == 0; continue; }
        char *eq = strchr(line, '=');
        if (in && eq && (size_t)(eq - line) == strlen(s(key)) && strncasecmp(line, key, eq - line) == 0) { snprintf(out, (size_t)n, "%s", eq + 1); break; }
    }
    if (f) fclose(f);
    return (unsigned)strlen(out);
}
int WritePrivateProfileStringA(const char *sec, const char *key, const char *val, const char *file) {
    char line[1024], want[256], *text = calloc(1, 1); size_t len = 0; int in = 0, done = 0; FILE *f = fopen(s(file), "r");
#define ADD(...) do { char t[1100]; int k = snprintf(t, sizeof t, __VA_ARGS__); text = realloc(text, len + k + 1); memcpy(text + len, t, k + 1); len += k; } while (0)
    snprintf(want, sizeof want, "[%s]", s(sec));
    while (f && fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = 0;
        char *eq = strchr(line, '=');
        if (line[0] == '[') { if (in && !done) { ADD("%s=%s\r\n", s(key), s(val)); done = 1; } in = strcasecmp(line, want) == 0; }
        else if (in && !done && eq && (size_t)(eq - line) == strlen(s(key)) && strncasecmp(line, key, eq - line) == 0) { ADD("%s=%s\r\n", s(key), s(val)); done = 1; continue; }
        ADD("%s\r\n", line);
    }
    if (f) fclose(f);
    if (!done) { if (!in) ADD("%s\r\n", want); ADD("%s=%s\r\n", s(key), s(val)); }
    f = fopen(s(file), "w");
    if (f) { fputs(text, f); fclose(f); }
    free(text);
    return f != NULL;
}

/* user32 */
int ExitWindowsEx(int flags, int reason) { SAY("ExitWindowsEx flags=%d reason=%d (reboot requested)", flags, reason); return 1; }
int SystemParametersInfo(int action, int param, int pv, int winini) { (void)pv; SAY("SystemParametersInfo action=%d param=%d flags=%d", action, param, winini); return 1; }
/* DEVMODE: dmPelsWidth at byte 108, dmPelsHeight at 112; the display stands at 800 x 600 */
int EnumDisplaySettings(int dev, int mode, char *dm) { (void)dev; (void)mode; *(int *)(dm + 108) = 800; *(int *)(dm + 112) = 600; return 1; }
int ChangeDisplaySettings(char *dm, int flags) { SAY("ChangeDisplaySettings %d x %d flags=%d", *(int *)(dm + 108), *(int *)(dm + 112), flags); return 0; }
/* The low-level mouse hook (WH_MOUSE_LL, 14): a thread watches the X display's button presses (XInput 2 raw
 * events on the root window, which come for every click whichever window takes it; libX11 and libXi are loaded
 * when the hook is set) and hands each left-button press to the hook procedure, as WM_LBUTTONDOWN with an
 * MSLLHOOKSTRUCT (the pointer's screen point, mouse data, flags, time in ms, extra info). One hook at a time;
 * unhooked, the thread ends. Other hook kinds are accepted and never called. */
typedef struct { int x, y, mouseData, flags, time; void *extra; } MSLLHOOKSTRUCT;
typedef int (*HOOKPROC)(int code, long w, MSLLHOOKSTRUCT *l);
/* Xlib's XGenericEventCookie (in a 192-byte XEvent), XIRawEvent's head and XIEventMask */
typedef union { struct { int type; unsigned long serial; int send_event; void *dpy; int extension, evtype; unsigned cookie; void *data; } c; long pad[24]; } XEV;
typedef struct { int type; unsigned long serial; int send_event; void *dpy; int extension, evtype; unsigned long time; int deviceid, sourceid, detail, flags; } XIRAW;
typedef struct { int deviceid, mask_len; unsigned char *mask; } XIMASK;
static HOOKPROC mouse_proc;
static int mouse_watching;
static pthread_mutex_t mouse_lock = PTHREAD_MUTEX_INITIALIZER;
#define X(lib, ret, name, ...) ret (*name)(__VA_ARGS__) = lib ? dlsym(lib, #name) : NULL
static void *mouse_watch(void *arg) {
    void *x11 = dlopen("libX11.so.6", RTLD_NOW), *xi = dlopen("libXi.so.6", RTLD_NOW), *dpy = NULL;
    X(x11, void *, XOpenDisplay, const char *); X(x11, unsigned long, XDefaultRootWindow, void *);
    X(x11, int, XQueryExtension, void *, const char *, int *, int *, int *); X(x11, int, XPending, void *);
    X(x11, int, XNextEvent, void *, XEV *); X(x11, int, XGetEventData, void *, XEV *); X(x11, void, XFreeEventData, void *, XEV *);
    X(x11, int, XQueryPointer, void *, unsigned long, unsigned long *, unsigned long *, int *, int *, int *, int *, unsigned *);
    X(x11, int, XCloseDisplay, void *); X(xi, int, XIQueryVersion, void *, int *, int *); X(xi, int, XISelectEvents, void *, unsigned long, XIMASK *, int);
    unsigned char bits[2] = { 0, 0x80 };  /* XI_RawButtonPress (15) */
    XIMASK mask = { 1, 2, bits };         /* XIAllMasterDevices */
    int op, e1, e2, major = 2, minor = 2, x, y, wx, wy; unsigned long r, c; unsigned m; XEV ev; (void)arg;
    if (XOpenDisplay && XDefaultRootWindow && XQueryExtension && XPending && XNextEvent && XGetEventData && XFreeEventData && XQueryPointer &&
        XCloseDisplay && XIQueryVersion && XISelectEvents && (dpy = XOpenDisplay(NULL)) &&
        (!XQueryExtension(dpy, "XInputExtension", &op, &e1, &e2) || XIQueryVersion(dpy, &major, &minor) != 0))
        XCloseDisplay(dpy), dpy = NULL;
    if (dpy) XISelectEvents(dpy, XDefaultRootWindow(dpy), &mask, 1);
    else SAY("SetWindowsHookExW: no X display with XInput 2 (libX11, libXi), the mouse hook is never called");
    pthread_mutex_lock(&mouse_lock);
    while (dpy && mouse_proc) {
        while (mouse_proc && XPending(dpy)) {
            XNextEvent(dpy, &ev);
            if (ev.c.type != 35 || ev.c.extension != op || !XGetEventData(dpy, &ev)) continue;  /* GenericEvent */
            XIRAW *raw = ev.c.data;
            if (ev.c.evtype == 15 && raw->detail == 1 && XQueryPointer(dpy, XDefaultRootWindow(dpy), &r, &c, &x, &y, &wx, &wy, &m)) {
                MSLLHOOKSTRUCT hs = { x, y, 0, 0, (int)raw->time, NULL };
                mouse_proc(0, 0x201, &hs);  /* HC_ACTION, WM_LBUTTONDOWN */
            }
            XFreeEventData(dpy, &ev);
        }
        pthread_mutex_unlock(&mouse_lock);
        usleep(10000);
        pthread_mutex_lock(&mouse_lock);
    }
    mouse_watching = 0;
    pthread_mutex_unlock(&mouse_lock);
    if (dpy) XCloseDisplay(dpy);
    return NULL;
}
void *SetWindowsHookExW(int id, void *proc, void *mod, int thread) {
    pthread_t t;
    (void)mod; (void)thread; SAY("SetWindowsHookExW id=%d", id);
    if (id != 14) return (void *)1;
    pthread_mutex_lock(&mouse_lock);
    mouse_proc = (HOOKPROC)proc;
    if (!mouse_watching && pthread_create(&t, NULL, mouse_watch, NULL) == 0) { mouse_watching = 1; pthread_detach(t); }
    pthread_mutex_unlock(&mouse_lock);
    return (void *)2;
}
int UnhookWindowsHookEx(void *hook) {
    if (hook == (void *)2) { pthread_mutex_lock(&mouse_lock); mouse_proc = NULL; pthread_mutex_unlock(&mouse_lock); }
    return 1;
}
int CallNextHookEx(int id, int code, void *w, void *l) { (void)id; (void)code; (void)w; (void)l; return 0; }

/* advapi32: the shutdown privilege is always granted; the registry holds no keys */
int OpenProcessToken(int proc, int access, int *token) { (void)proc; (void)access; *token = 4; return 1; }
int LookupPrivilegeValue(const char *sys, const char *name, int luid[2]) { (void)sys; luid[0] = strcmp(s(name), "SeShutdownPrivilege") == 0 ? 19 : 0; luid[1] = 0; return luid[0] != 0; }
int AdjustTokenPrivileges(int token, int all, void *state, int len, int prev, int rlen) { (void)token; (void)all; (void)state; (void)len; (void)prev; (void)rlen; return 1; }
int RegOpenKeyEx(int key, const char *sub, int opt, int mask, int *res) { (void)key; (void)sub; (void)opt; (void)mask; *res = 0; return 2; /* ERROR_FILE_NOT_FOUND */ }
int RegCloseKey(int key) { (void)key; return 0; }

/* shell32: ShellExecute answers above 32 for success */
int ShellExecute(int wnd, const char *op, const char *file, const char *params, const char *dir, int show) {
    (void)wnd; SAY("ShellExecute %s %s params \"%s\" in %s show=%d", s(op), s(file), s(params), s(dir), show); return 42;
}

/* ewfapi: volume names come as null-terminated UTF-16; the protected volume reports EWF_RAM, EWF_ENABLED, in a
 * new buffer that the caller frees (LocalFree, Marshal.FreeHGlobal), as on Windows */
int EwfMgrOpenProtected(const unsigned short *vol) {
    char v[64]; int i = 0;
    for (; vol && vol[i] && i < 63; i++) v[i] = (char)vol[i];
    v[i] = 0; SAY("EwfMgrOpenProtected %s", v); return 1;
}
int EwfMgrClose(int h) { SAY("EwfMgrClose %d", h); return 1; }
int EwfMgrCommit(int h) { SAY("EwfMgrCommit %d", h); return 1; }
int EwfMgrEnable(int h) { SAY("EwfMgrEnable %d", h); return 1; }
int EwfMgrDisable(int h, int commit) { SAY("EwfMgrDisable %d commit=%d", h, commit); return 1; }
void *EwfMgrGetProtectedVolumeConfig(int h) { (void)h; return calloc(8, sizeof(int)); }

/* susi: the board's GPIO pins (pin 1 drives the buzzer) */
int SusiDllInit(void) { return 1; }
int SusiIOAvailable(void) { return 1; }
int SusiIOSetDirection(int pin, int dir, int *mask) { SAY("SusiIOSetDirection pin=%d dir=%d", pin, dir); if (mask) *mask = dir ? (*mask | 1 << pin) : (*mask & ~(1 << pin)); return 1; }
int SusiIOWriteEx(int pin, int out) { SAY("SusiIOWriteEx pin=%d value=%d", pin, out); return 1; }
