/*
 * Stand-in shim, not part of the program: loaded with LD_PRELOAD so that Mono's SerialPort can open
 * the device stand-in's pseudo-terminal. A pseudo-terminal has no modem lines and no baud divisor,
 * so it refuses the requests Mono makes for DTR/RTS (TIOCMGET, TIOCMSET, TIOCMBIS, TIOCMBIC) and for
 * the custom rate of 250000 baud (TIOCGSERIAL, TIOCSSERIAL) with ENOTTY. Those requests are answered
 * with success on a tty; every other call is passed through unchanged.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <linux/serial.h>
#include <stdarg.h>
#include <string.h>
#include <sys/ioctl.h>
#include <unistd.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list args;
    void *arg;
    int result;

    va_start(args, request);
    arg = va_arg(args, void *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    result = real_ioctl(fd, request, arg);
    if (result == -1 && errno == ENOTTY && isatty(fd)) {
        switch (request) {
        case TIOCMGET:
            *(int *)arg = 0;
            return 0;
        case TIOCGSERIAL:
            memset(arg, 0, sizeof(struct serial_struct));
            return 0;
        case TIOCMSET:
        case TIOCMBIS:
        case TIOCMBIC:
        case TIOCSSERIAL:
            return 0;
        }
    }
    return result;
}
