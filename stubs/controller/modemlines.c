/*
 * A plain stand-in for the modem lines of a serial port, for use with the lighting-gateway
 * stand-in in this folder (see start.sh).
 *
 * A pseudo-terminal has no RTS/DTR/CTS/DSR lines, so the TIOCM* ioctls that Mono's SerialPort
 * issues when it opens a port fail there with "Inappropriate ioctl for device" and the open
 * fails. Preloaded with LD_PRELOAD, this library lets those ioctls succeed on a terminal that
 * refuses them: it keeps the lines' state for each descriptor itself. Every other ioctl, and
 * every descriptor whose driver supports the modem lines, goes to the C library unchanged.
 *
 * Build: gcc -shared -fPIC -o libmodemlines.so modemlines.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <unistd.h>

#define MAX_FDS 4096

/* Lines as a port with a device attached reports them: DSR, CTS and CD on. */
static int lines[MAX_FDS];
static unsigned char known[MAX_FDS];

static int (*real_ioctl)(int, unsigned long, ...);

static int is_modem_request(unsigned long request)
{
    return request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC;
}

int ioctl(int fd, unsigned long request, ...)
{
    va_list ap;
    void *arg;
    int result;
    int *value;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);

    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");

    result = real_ioctl(fd, request, arg);
    if (result == 0 || !is_modem_request(request) || (errno != ENOTTY && errno != EINVAL))
        return result;
    if (fd < 0 || fd >= MAX_FDS || !isatty(fd) || arg == NULL)
        return result;

    if (!known[fd]) {
        lines[fd] = TIOCM_DSR | TIOCM_CTS | TIOCM_CD;
        known[fd] = 1;
    }
    value = (int *)arg;
    switch (request) {
    case TIOCMGET:
        *value = lines[fd];
        break;
    case TIOCMSET:
        lines[fd] = *value;
        break;
    case TIOCMBIS:
        lines[fd] |= *value;
        break;
    case TIOCMBIC:
        lines[fd] &= ~*value;
        break;
    }
    errno = 0;
    return 0;
}
