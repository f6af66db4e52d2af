/* Stand-in for the Windows host under Mono on Linux (LD_PRELOAD library).
 * 1. Drives: maps Windows drive paths (C:\..., D:\..., also after a cwd prefix such as /x/D:/...) to
 *    $WINDRIVES/C/..., $WINDRIVES/D/..., turning backslashes into slashes. WINDRIVES is read on every call.
 *    Use it with MONO_IOMAP=all, which makes Mono treat \ as a path separator.
 *    The drive list: Mono's Directory.GetLogicalDrives() reads /proc/self/mountinfo; that file here lists one
 *    mount "X:\" for each drive folder X under $WINDRIVES (C:\, D:\, and a USB drive E:\ ...).
 *    Programs: a program started by its Windows path (execve) runs from its drive folder.
 * 2. Serial ports: lets Mono open a pty (made by socat) as a serial port; the modem-line ioctls that a pty
 *    refuses answer success, and so does a parity setting (a pty has none: glibc then may report the dropped
 *    parity bit as EINVAL, seen when an even-parity port such as SCADA AFS 9600 8E1 was opened a second time).
 * Built and set up by stubs/env.sh. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <fcntl.h>
#include <sys/stat.h>
#include <dirent.h>
#include <unistd.h>
#include <sys/time.h>

static const char *map(const char *p, char *buf) {
    if (!p) return p;
    const char *root = getenv("WINDRIVES");
    if (!root) return p;
    const char *s = NULL;
    for (const char *q = p; q[0] && q[1]; q++)
        if (q[1] == ':' && (q[2] == '\\' || q[2] == '/' || q[2] == 0) && ((q[0]|32) >= 'a' && (q[0]|32) <= 'z') && (q == p || q[-1] == '/')) { s = q; break; }
    if (!s) { if (!strchr(p, '\\')) return p; s = NULL; }
    size_t n;
    if (s) { n = snprintf(buf, 4096, "%s/%c/%s", root, s[0] & ~32, s[2] ? s + 3 : ""); }
    else n = snprintf(buf, 4096, "%s", p);
    for (char *c = buf + (s ? strlen(root) : 0); *c; c++) if (*c == '\\') *c = '/';
    (void)n; return buf;
}
/* /proc/self/mountinfo as a Windows host has it: the drive folders under $WINDRIVES, as "X:\" */
static int drives_fd(const char *p) {
    const char *root = getenv("WINDRIVES");
    if (!root || !p || strcmp(p, "/proc/self/mountinfo") != 0) return -1;
    FILE *f = tmpfile(); char d[4096]; struct stat st;
    if (!f) return -1;
    for (char l = 'A'; l <= 'Z'; l++) {
        snprintf(d, sizeof d, "%s/%c", root, l);
        if (stat(d, &st) == 0 && S_ISDIR(st.st_mode)) fprintf(f, "%d 1 8:%d / %c:\\134 rw - vfat /dev/win%c rw\n", 100 + l, l, l, l);
    }
    fflush(f);
    int fd = dup(fileno(f)); fclose(f); lseek(fd, 0, SEEK_SET); return fd;
}
#define REAL(name) static __typeof__(name) *real; if (!real) real = dlsym(RTLD_NEXT, #name)
int open(const char *p, int f, ...) { REAL(open); char b[4096]; int dfd = drives_fd(p); if (dfd >= 0) return dfd; mode_t m = 0; if (f & O_CREAT) { va_list a; va_start(a, f); m = va_arg(a, int); va_end(a); } return real(map(p, b), f, m); }
int open64(const char *p, int f, ...) { REAL(open64); char b[4096]; int dfd = drives_fd(p); if (dfd >= 0) return dfd; mode_t m = 0; if (f & O_CREAT) { va_list a; va_start(a, f); m = va_arg(a, int); va_end(a); } return real(map(p, b), f, m); }
int openat(int d, const char *p, int f, ...) { REAL(openat); char b[4096]; int dfd = drives_fd(p); if (dfd >= 0) return dfd; mode_t m = 0; if (f & O_CREAT) { va_list a; va_start(a, f); m = va_arg(a, int); va_end(a); } return real(d, map(p, b), f, m); }
int stat(const char *p, struct stat *s) { REAL(stat); char b[4096]; return real(map(p, b), s); }
int lstat(const char *p, struct stat *s) { REAL(lstat); char b[4096]; return real(map(p, b), s); }
int stat64(const char *p, struct stat64 *s) { REAL(stat64); char b[4096]; return real(map(p, b), s); }
int lstat64(const char *p, struct stat64 *s) { REAL(lstat64); char b[4096]; return real(map(p, b), s); }
int access(const char *p, int m) { REAL(access); char b[4096]; return real(map(p, b), m); }
int mkdir(const char *p, mode_t m) { REAL(mkdir); char b[4096]; return real(map(p, b), m); }
int rmdir(const char *p) { REAL(rmdir); char b[4096]; return real(map(p, b)); }
int unlink(const char *p) { REAL(unlink); char b[4096]; return real(map(p, b)); }
int rename(const char *o, const char *n) { REAL(rename); char b[4096], c[4096]; return real(map(o, b), map(n, c)); }
DIR *opendir(const char *p) { REAL(opendir); char b[4096]; return real(map(p, b)); }

int __xstat(int v, const char *p, struct stat *s) { REAL(__xstat); char b[4096]; return real(v, map(p, b), s); }
int __lxstat(int v, const char *p, struct stat *s) { REAL(__lxstat); char b[4096]; return real(v, map(p, b), s); }
int __xstat64(int v, const char *p, struct stat64 *s) { REAL(__xstat64); char b[4096]; return real(v, map(p, b), s); }
int __lxstat64(int v, const char *p, struct stat64 *s) { REAL(__lxstat64); char b[4096]; return real(v, map(p, b), s); }
int fstatat(int d, const char *p, struct stat *s, int f) { REAL(fstatat); char b[4096]; return real(d, map(p, b), s, f); }
int fstatat64(int d, const char *p, struct stat64 *s, int f) { REAL(fstatat64); char b[4096]; return real(d, map(p, b), s, f); }
int chmod(const char *p, mode_t m) { REAL(chmod); char b[4096]; return real(map(p, b), m); }
int utimes(const char *p, const struct timeval t[2]) { REAL(utimes); char b[4096]; return real(map(p, b), t); }
int utimensat(int d, const char *p, const struct timespec t[2], int f) { REAL(utimensat); char b[4096]; return real(d, map(p, b), t, f); }
int link(const char *o, const char *n) { REAL(link); char b[4096], c[4096]; return real(map(o, b), map(n, c)); }
char *realpath(const char *p, char *r) { REAL(realpath); char b[4096]; return real(map(p, b), r); }
FILE *fopen(const char *p, const char *m) { REAL(fopen); char b[4096]; return real(map(p, b), m); }
FILE *fopen64(const char *p, const char *m) { REAL(fopen64); char b[4096]; return real(map(p, b), m); }
/* Programs started by a Windows path (Shell("C:\DORVONIA\ClockApp.exe")) run from their drive folder */
int execve(const char *p, char *const argv[], char *const envp[]) { REAL(execve); char b[4096]; return real(map(p, b), argv, envp); }
int truncate(const char *p, off_t l) { REAL(truncate); char b[4096]; return real(map(p, b), l); }
int creat(const char *p, mode_t m) { REAL(creat); char b[4096]; return real(map(p, b), m); }
#include <sys/ioctl.h>
#include <errno.h>
int ioctl(int fd, unsigned long req, ...) {
    REAL(ioctl); va_list a; va_start(a, req); void *arg = va_arg(a, void *); va_end(a);
    int r = real(fd, req, arg);
    if (r < 0 && errno == ENOTTY && (req == TIOCMGET || req == TIOCMSET || req == TIOCMBIS || req == TIOCMBIC)) {
        if (req == TIOCMGET && arg) *(int *)arg = TIOCM_DSR | TIOCM_CTS | TIOCM_CD;
        return 0;
    }
    return r;
}
#include <termios.h>
int tcsetattr(int fd, int act, const struct termios *t) {
    REAL(tcsetattr); int r = real(fd, act, t); char n[64];
    if (r < 0 && errno == EINVAL && t && (t->c_cflag & PARENB) && ttyname_r(fd, n, sizeof n) == 0 && !strncmp(n, "/dev/pts/", 9)) return 0;
    return r;
}
