/* Stand-in for the COM port driver: an LD_PRELOAD library that lets Mono's SerialPort use the
 * pseudo-terminal that stubs/run.sh links as /dev/ttyUSB0, and nothing else.
 * - A pty refuses the modem-line ioctls (DTR, RTS) that SerialPort.Open sends: on that port they
 *   succeed and do nothing.
 * - A Windows COM port returns at once from a read of nothing; Mono waits ReadTimeout in poll and
 *   throws: on that port a poll with nothing to read returns at once as readable, and the read
 *   of zero bytes that follows returns 0. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <poll.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <sys/stat.h>

static int is_port(int fd)
{
    struct stat port, st;
    if (stat("/dev/ttyUSB0", &port) != 0 || fstat(fd, &st) != 0) return 0;
    return S_ISCHR(st.st_mode) && st.st_rdev == port.st_rdev;
}

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, void *);
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real) real = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    if ((request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC) && is_port(fd)) {
        if (request == TIOCMGET) *(int *)arg = 0;
        return 0;
    }
    return real(fd, request, arg);
}

int poll(struct pollfd *fds, nfds_t nfds, int timeout)
{
    static int (*real)(struct pollfd *, nfds_t, int);
    if (!real) real = (int (*)(struct pollfd *, nfds_t, int))dlsym(RTLD_NEXT, "poll");
    int waiting = 0;
    if (nfds == 1 && (fds[0].events & POLLIN) && is_port(fds[0].fd)
        && ioctl(fds[0].fd, FIONREAD, &waiting) == 0 && waiting == 0) {
        fds[0].revents = POLLIN;
        return 1;
    }
    return real(fds, nfds, timeout);
}
