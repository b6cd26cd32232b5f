/* Stand-in for a serial cable's modem lines (DTR, RTS, CTS...), loaded with LD_PRELOAD into
   the process that holds frmMain. A pseudo-terminal has no modem lines and refuses TIOCMGET and
   TIOCMSET with ENOTTY, so Mono's SerialPort can't open it; here they read as 0 and any setting
   is accepted. Every other call goes on to the real ioctl unchanged. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, void *);
    va_list args;
    va_start(args, request);
    void *arg = va_arg(args, void *);
    va_end(args);
    if (!real)
        real = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    int result = real(fd, request, arg);
    if (result == -1 && errno == ENOTTY && (request == TIOCMGET || request == TIOCMSET)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        return 0;
    }
    return result;
}
