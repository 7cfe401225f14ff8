/* shim.c -- LD_PRELOAD shim that lets Mono's SerialPort open a pseudo-terminal (the socat port
 * in front of the RS-7 stand-in, see ../rs7.sh).
 * SerialPort.Open sets and reads the modem lines (DTR, RTS, CTS...) with TIOCMGET/TIOCMSET/
 * TIOCMBIS/TIOCMBIC, which a pty refuses with ENOTTY or EINVAL, so Open fails with "Inappropriate
 * ioctl for device". This wraps ioctl and reports success for those four requests when the real
 * call fails that way (TIOCMGET then reads DTR, RTS, CTS, DSR and CD as set); every other call is
 * passed through unchanged.
 * Build: gcc -shared -fPIC -o libptyshim.so shim.c -ldl
 * Use:   LD_PRELOAD=/path/libptyshim.so mono Program.exe
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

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
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET && arg)
            *(int *)arg = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
        errno = 0;
        return 0;
    }
    errno = err;
    return rc;
}
