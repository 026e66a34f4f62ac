/* Test aid for the FTD2XX_NET stand-in, not product code: Mono 6.8's System.IO.Ports cannot open a
 * pseudo-terminal. SerialPort.Open sets the DTR line (and RTS without RTS handshake) through the
 * modem-line ioctls (TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC), which a pseudo-terminal has not, so it
 * throws "Inappropriate ioctl for device". Loaded with LD_PRELOAD, this library answers those four
 * ioctls on a terminal that refuses them as a port with no modem lines raised would: TIOCMGET gives
 * 0, the others do nothing. Every other call goes to the real ioctl unchanged. As a Windows COM port,
 * a terminal that SerialPort opens is held by one opening at a time: the first of these ioctls takes
 * an exclusive lock on it (kept until it is closed), and another opening fails there with EBUSY, so a
 * second relay moves on to the next adapter. A pseudo-terminal whose pair has gone (its socat ended, as
 * a USB adapter is pulled) is hung up and its reads give end of file; here they fail with EIO, as
 * reads of a pulled COM port fail on Windows, so SerialPort.Read throws IOException.
 * Build: gcc -shared -fPIC -o libptytiocm.so ptytiocm.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/file.h>
#include <sys/ioctl.h>
#include <sys/stat.h>
#include <sys/sysmacros.h>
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
    int modem = (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC);
    if (modem && isatty(fd) && flock(fd, LOCK_EX | LOCK_NB) == -1) {
        errno = EBUSY;
        return -1;
    }
    r = real_ioctl(fd, request, arg);
    if (r == -1 && errno == ENOTTY && modem && isatty(fd)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        return 0;
    }
    return r;
}

ssize_t read(int fd, void *buf, size_t count)
{
    static ssize_t (*real_read)(int, void *, size_t);
    struct stat st;
    if (!real_read)
        real_read = (ssize_t (*)(int, void *, size_t))dlsym(RTLD_NEXT, "read");
    ssize_t r = real_read(fd, buf, count);
    /* 136-143: the pseudo-terminals' slave ends */
    if (r == 0 && count > 0 && fstat(fd, &st) == 0 && S_ISCHR(st.st_mode) && major(st.st_rdev) >= 136 && major(st.st_rdev) <= 143) {
        errno = EIO;
        return -1;
    }
    return r;
}
