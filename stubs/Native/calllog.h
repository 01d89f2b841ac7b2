/* The native stand-ins log each call as one line to standard error, and also append it to the
   file that DALRIVEL_CALL_LOG names. */
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>

static void call_log(const char *format, ...)
{
	char line[4096];
	va_list args;
	va_start(args, format);
	vsnprintf(line, sizeof line, format, args);
	va_end(args);
	fprintf(stderr, "%s\n", line);
	const char *name = getenv("DALRIVEL_CALL_LOG");
	FILE *log = name ? fopen(name, "a") : NULL;
	if (log) {
		fprintf(log, "%s\n", line);
		fclose(log);
	}
}
