/* Stand-in for the modem lines (DTR/RTS/CTS...) of a serial device, for the pseudo-terminals socat makes in place
 * of the GPS receiver and the yield monitor. Mono's SerialPort.Open sets RTS through ioctl(TIOCMGET/TIOCMSET); a
 * pseudo-terminal has no modem lines and since Linux 5.13 answers ENOTTY, which Mono 6.8 takes for a failed open.
 * Loaded with LD_PRELOAD, this answers those requests on such a device as a port whose lines are all off; every other
 * ioctl goes to the C library unchanged.
 * Build: gcc -shared -fPIC -O2 -o ptyioctl.so ptyioctl.c -ldl (.ci/run does; the README says how to start the program with it) */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long req, ...) {
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    va_start(ap, req);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real) real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int r = real(fd, req, arg);
    if (r == -1 && errno == ENOTTY && (req == TIOCMGET || req == TIOCMSET || req == TIOCMBIS || req == TIOCMBIC)) {
        if (req == TIOCMGET) *(int *)arg = 0;
        errno = 0;
        return 0;
    }
    return r;
}
