/* Stand-in helper for the total station's serial cable: an LD_PRELOAD shim for Mono's
 * SerialPort, which cannot open a pseudo-terminal otherwise:
 * - it asks for the modem lines (TIOCMGET, TIOCMSET, TIOCMBIS, TIOCMBIC); a pty has none and
 *   answers ENOTTY: here those calls succeed on a terminal, with every line reported up;
 * - it sets 7 data bits and even parity; a pty keeps 8 bits and no parity, and the C library
 *   reports that as EINVAL: here tcsetattr succeeds when only those bits were not taken.
 * Everything else goes through unchanged. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <termios.h>
#include <unistd.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list ap;
    void *arg;
    int rc, err;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    rc = real_ioctl(fd, request, arg);
    err = errno;
    if (rc == -1 && (err == ENOTTY || err == EINVAL) &&
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC) &&
        isatty(fd)) {
        if (request == TIOCMGET)
            *(int *)arg = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
        return 0;
    }
    errno = err;
    return rc;
}

int tcsetattr(int fd, int actions, const struct termios *t)
{
    static int (*real_tcsetattr)(int, int, const struct termios *);
    struct termios now;
    int rc, err;

    if (!real_tcsetattr)
        real_tcsetattr = (int (*)(int, int, const struct termios *))dlsym(RTLD_NEXT, "tcsetattr");
    rc = real_tcsetattr(fd, actions, t);
    err = errno;
    if (rc == -1 && err == EINVAL && tcgetattr(fd, &now) == 0 &&
        (now.c_cflag | CSIZE | PARENB | PARODD) == (t->c_cflag | CSIZE | PARENB | PARODD))
        return 0;
    errno = err;
    return rc;
}
