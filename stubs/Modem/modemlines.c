/* Stand-in for the modem-control lines (DTR, RTS, CTS, DSR, CD) of the serial port the GSM modem
 * stand-in (modem.py) offers as a pseudo-terminal. A pty has no such lines, and Mono 6.8's
 * SerialPort.Open fails when it sets DTR there (ioctl TIOCMGET gives ENOTTY on newer kernels).
 * Loaded with LD_PRELOAD, this ioctl answers the modem-line requests that a pty refuses as a port
 * with a modem attached would: every line up, setting them succeeds. All else goes to libc. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, void *);
    va_list ap;
    void *arg;
    int r;
    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl) real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    r = real_ioctl(fd, request, arg);
    if (r == -1 && (errno == ENOTTY || errno == EINVAL) &&
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET) *(int *)arg = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
        return 0;
    }
    return r;
}
