/*
 * ptyshim: stand-in for the modem-control lines of a real serial port, for a pseudo-terminal.
 *
 * Mono's SerialPort.Open sets and reads the modem lines (ioctl TIOCMGET / TIOCMSET / TIOCMBIS /
 * TIOCMBIC), which a pseudo-terminal lacks, so the open fails with "Inappropriate ioctl for
 * device". Loaded with LD_PRELOAD, this library answers those four requests with success on a
 * terminal that refuses them, keeping the lines' state per process; every other ioctl goes to the
 * C library unchanged.
 *
 * Build: gcc -shared -fPIC -O2 -o ptyshim.so ptyshim.c -ldl
 * Use:   LD_PRELOAD=/path/to/ptyshim.so mono Program.exe
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <termios.h>
#include <unistd.h>

static int lines = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CAR;

int ioctl(int fd, unsigned long request, ...)
{
	static int (*real_ioctl)(int, unsigned long, ...);
	va_list ap;
	void *arg;
	int rc;

	va_start(ap, request);
	arg = va_arg(ap, void *);
	va_end(ap);
	if (!real_ioctl)
		real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");

	rc = real_ioctl(fd, request, arg);
	if (rc == -1 && (errno == ENOTTY || errno == EINVAL) && isatty(fd) && arg != NULL) {
		int *bits = (int *)arg;
		switch (request) {
		case TIOCMGET: *bits = lines; return 0;
		case TIOCMSET: lines = *bits | TIOCM_CTS | TIOCM_DSR | TIOCM_CAR; return 0;
		case TIOCMBIS: lines |= *bits; return 0;
		case TIOCMBIC: lines &= ~*bits; return 0;
		}
	}
	return rc;
}
