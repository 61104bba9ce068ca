/* Part of the Cipherlab terminal stand-in: the terminal's cradle is a pseudo-terminal (see
   cipherlab.py), which has no modem control lines, and Mono's SerialPort sets DTR and RTS when it
   opens a port. Preloaded (LD_PRELOAD=libmodemlines.so), this answers the modem-line ioctls that a
   pseudo-terminal refuses as a cradle would (lines set, DSR/CTS/CD up) and passes every other call
   on. Build: stubs/Cipherlab/build.sh */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    void *arg;
    int r;
    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real)
        real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    r = real(fd, request, arg);
    if (r == -1 && (errno == ENOTTY || errno == EINVAL))
    {
        if (request == TIOCMGET) { *(int *)arg = TIOCM_DSR | TIOCM_CTS | TIOCM_CD | TIOCM_DTR | TIOCM_RTS; return 0; }
        if (request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC) return 0;
    }
    return r;
}
