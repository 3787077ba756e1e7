/* Stand-in for the parts of a real serial port that a pty lacks, loaded with LD_PRELOAD under Mono.
 * - Mono's SerialPort.Open sets RTS/DTR through the TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC ioctls,
 *   which a pty refuses; on a tty that refuses them they succeed here (no lines set).
 * - As on Windows, closing a port ends a read that waits on it: an endless poll of one tty is
 *   polled in slices and returns, with nothing to read, once that descriptor has been closed. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <poll.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <unistd.h>

#define MAX_FD 4096
static volatile unsigned closes[MAX_FD];

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, void *);
    va_list ap;
    void *arg;
    int rc;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    rc = real_ioctl(fd, request, arg);
    if (rc == -1 && errno == ENOTTY && isatty(fd) &&
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET && arg)
            *(int *)arg = 0;
        errno = 0;
        return 0;
    }
    return rc;
}

int close(int fd)
{
    static int (*real_close)(int);
    if (!real_close)
        real_close = (int (*)(int))dlsym(RTLD_NEXT, "close");
    if (fd >= 0 && fd < MAX_FD)
        closes[fd]++;
    return real_close(fd);
}

int poll(struct pollfd *fds, nfds_t nfds, int timeout)
{
    static int (*real_poll)(struct pollfd *, nfds_t, int);
    unsigned seen;
    int rc;

    if (!real_poll)
        real_poll = (int (*)(struct pollfd *, nfds_t, int))dlsym(RTLD_NEXT, "poll");
    if (timeout >= 0 || nfds != 1 || fds[0].fd < 0 || fds[0].fd >= MAX_FD || !isatty(fds[0].fd))
        return real_poll(fds, nfds, timeout);
    seen = closes[fds[0].fd];
    do {
        rc = real_poll(fds, nfds, 50);
    } while (rc == 0 && closes[fds[0].fd] == seen);
    if (closes[fds[0].fd] == seen)
        return rc;
    /* closed, and perhaps opened again on another port: nothing of that one is read here */
    fds[0].revents = 0;
    return 0;
}
