/* Stands in for the modem-control lines (DTR, RTS) of the serial label printer's port. Here the
 * printer is a pseudo-terminal pair (socat), and Linux 5.13+ answers TIOCMGET/TIOCMSET on a
 * pseudo-terminal with ENOTTY, which Debian's Mono 6.8 SerialPort.Open takes as a failure
 * (mono/mono#21203, mended in later Mono). Loaded with LD_PRELOAD (tests/run.sh), it keeps the
 * lines' bits per pseudo-terminal descriptor; every other call goes to the real ioctl.
 * Build: gcc -shared -fPIC -o ptymodem.so ptymodem.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <unistd.h>

static int Linii[1024];

int ioctl(int fd, unsigned long request, ...)
{
	static int (*Vistinski)(int, unsigned long, void *);
	va_list ap;
	void *arg;
	int rez;

	va_start(ap, request);
	arg = va_arg(ap, void *);
	va_end(ap);
	if (!Vistinski)
		Vistinski = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
	rez = Vistinski(fd, request, arg);
	if (rez == -1 && errno == ENOTTY && fd >= 0 && fd < 1024 && isatty(fd)) {
		if (request == TIOCMGET) {
			*(int *)arg = Linii[fd];
			return 0;
		}
		if (request == TIOCMSET) {
			Linii[fd] = *(int *)arg;
			return 0;
		}
	}
	return rez;
}
