/* LD_PRELOAD stand-in for a serial port's modem-control lines on a pseudo-terminal (Linux).
 * Mono's SerialPort sets RTS/DTR through ioctl TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC while it opens
 * a port, and a pty (the device's stand-in made with socat) answers those with ENOTTY, so Open
 * fails. Here such a call on a terminal that refuses it keeps the line bits per descriptor and
 * succeeds; every other ioctl goes to the C library unchanged. Built apart from libWinApi.so,
 * and loaded only through LD_PRELOAD. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

typedef int (*ioctl_t)(int, unsigned long, ...);

#define MAXFD 1024
static int lines[MAXFD];

int ioctl(int fd, unsigned long request, ...)
{
    static ioctl_t real;
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real) real = (ioctl_t)dlsym(RTLD_NEXT, "ioctl");
    int r = real(fd, request, arg);
    if (r == 0 || errno != ENOTTY || fd < 0 || fd >= MAXFD || !arg) return r;
    int *bits = arg;
    switch (request) {
    case TIOCMGET: *bits = lines[fd]; break;
    case TIOCMSET: lines[fd] = *bits; break;
    case TIOCMBIS: lines[fd] |= *bits; break;
    case TIOCMBIC: lines[fd] &= ~*bits; break;
    default: return r;
    }
    errno = 0;
    return 0;
}
