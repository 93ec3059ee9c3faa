/* Stand-in part of the meter stand-in: an LD_PRELOAD library that lets the modem-line ioctls
   (DTR/RTS/CTS/DSR, break) succeed on a pseudo-terminal, which has no modem lines, so that
   Mono's SerialPort can open the pty made by socat. Set only when running against the stand-in. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long req, ...)
{
	static int (*real)(int, unsigned long, ...);
	va_list ap;
	void *arg;
	int rc;

	va_start(ap, req);
	arg = va_arg(ap, void *);
	va_end(ap);
	if (!real)
		real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
	rc = real(fd, req, arg);
	if (rc < 0 && (errno == ENOTTY || errno == EINVAL)) {
		switch (req) {
		case TIOCMGET:
			*(int *)arg = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
			return 0;
		case TIOCMSET: case TIOCMBIS: case TIOCMBIC: case TIOCSBRK: case TIOCCBRK:
			return 0;
		}
	}
	return rc;
}
