/* Stand-in for the serial cable's modem lines (DTR, RTS ...). A pseudo-terminal has none, so the
   ioctls that Mono's SerialPort uses to set them fail with ENOTTY and it throws IOException. Preloaded
   into the program (LD_PRELOAD), this passes every ioctl to the real one and, only where that fails
   with ENOTTY, keeps the lines of TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC in one variable.
   Built by the start and the tests: gcc -shared -fPIC -o stubs/modemlines.so stubs/modemlines.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

static int lines;

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    va_start(ap, request);
    int *arg = va_arg(ap, int *);
    va_end(ap);
    if (!real)
        real = dlsym(RTLD_NEXT, "ioctl");
    int r = real(fd, request, arg);
    if (r == 0 || errno != ENOTTY)
        return r;
    switch (request) {
    case TIOCMGET: *arg = lines; return 0;
    case TIOCMSET: lines = *arg; return 0;
    case TIOCMBIS: lines |= *arg; return 0;
    case TIOCMBIC: lines &= ~*arg; return 0;
    }
    return r;
}
