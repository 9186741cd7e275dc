/* Stand-in for a serial port's modem lines (DTR, RTS, ...), for the weighbridge's pseudo-terminal
 * stand-in. Mono's SerialPort sets DTR and RTS through the TIOCMGET/TIOCMSET ioctls, which a pty
 * refuses (ENOTTY), so it can't open one. Preloaded (LD_PRELOAD), this library answers the
 * modem-line ioctls on a terminal that refuses them, keeping the lines each descriptor set, and
 * hands every other call to the real ioctl. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <unistd.h>
#include <sys/ioctl.h>

#define MAXFD 1024

static int lines[MAXFD];

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list ap;
    void *arg;
    int rc, *bits;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    rc = real_ioctl(fd, request, arg);
    if (rc != -1 || errno != ENOTTY || fd < 0 || fd >= MAXFD || !isatty(fd))
        return rc;
    bits = arg;
    switch (request) {
    case TIOCMGET: *bits = lines[fd]; return 0;
    case TIOCMSET: lines[fd] = *bits; return 0;
    case TIOCMBIS: lines[fd] |= *bits; return 0;
    case TIOCMBIC: lines[fd] &= ~*bits; return 0;
    }
    errno = ENOTTY;
    return rc;
}
