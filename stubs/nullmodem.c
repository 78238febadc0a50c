/* Stand-in for a serial port's modem lines, preloaded with LD_PRELOAD beside the device
   stand-in (Device.vb). A pseudo-terminal has no modem lines, and Mono's SerialPort.Open sets
   DTR with an ioctl that fails on it; here TIOCMGET, TIOCMSET, TIOCMBIS and TIOCMBIC succeed
   where the real ioctl fails with ENOTTY. Every other call is left as it is. */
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
	int result;

	va_start(ap, request);
	arg = va_arg(ap, void *);
	va_end(ap);
	if (!real)
		real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
	result = real(fd, request, arg);
	if (result == -1 && errno == ENOTTY &&
	    (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
		if (request == TIOCMGET)
			*(int *)arg = 0;
		return 0;
	}
	return result;
}
