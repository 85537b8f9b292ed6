/*
 * Stand-in for coredll.dll, the phone's system library, which is a device and not rebuilt here.
 * It holds only the two calls the programs make: Sleep and PlaySound.
 * Build: gcc -shared -fPIC -o stubs/libcoredll.so stubs/coredll.c, then put stubs/ on
 * LD_LIBRARY_PATH so that Mono finds it for DllImport("coredll.dll") and Declare ... Lib "coredll".
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <time.h>

/* Sleeps that many milliseconds, a 32-bit DWORD as on the phone. */
void Sleep(uint32_t milliseconds)
{
	struct timespec ts;
	ts.tv_sec = milliseconds / 1000;
	ts.tv_nsec = (milliseconds % 1000) * 1000000L;
	nanosleep(&ts, NULL);
}

/* Plays no sound: writes one line with the sound's name and the flags to standard output, or
 * appends it to the file that COREDLL_LOG names. Returns nonzero, as a played sound does. */
int PlaySound(const char *name, void *hmod, int flags)
{
	const char *log = getenv("COREDLL_LOG");
	FILE *out = log ? fopen(log, "a") : stdout;
	if (out == NULL)
		return 0;
	fprintf(out, "PlaySound %s 0x%x\n", name ? name : "", flags);
	if (out == stdout)
		fflush(out);
	else
		fclose(out);
	return 1;
}
