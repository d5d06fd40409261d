/* Stand-in for a real serial port's modem lines (DTR, RTS, CTS ...), loaded with LD_PRELOAD.
 * Mono's SerialPort reads and sets those lines with TIOCMGET, TIOCMBIS, TIOCMBIC and TIOCMSET;
 * a pseudo-terminal has none and the kernel answers ENOTTY, so SerialPort.Open fails.
 * Where a terminal answers ENOTTY to one of these four, it succeeds here, TIOCMGET reporting
 * no line set; every other call is the real ioctl.
 * Build: gcc -shared -fPIC -o stubs/ptyioctl.so stubs/ptyioctl.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <unistd.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, void *);
    va_list ap;
    void *arg;
    int r;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    r = real_ioctl(fd, request, arg);
    if (r != 0 && errno == ENOTTY && isatty(fd)
        && (request == TIOCMGET || request == TIOCMBIS || request == TIOCMBIC || request == TIOCMSET)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        r = 0;
    }
    return r;
}
