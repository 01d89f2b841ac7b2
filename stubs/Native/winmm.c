/* Stand-in for Windows multimedia (winmm.dll) as libwinmm.so: there is no sound device here, so
   each call is logged (see calllog.h) and answers success. */
#include "calllog.h"

long mciSendString(const char *command, char *returned, int length, void *callback)
{
	call_log("mciSendString(\"%s\")", command);
	if (returned && length > 0)
		returned[0] = 0;
	return 0;
}

int PlaySound(const unsigned char *sound, int flags)
{
	call_log("PlaySound(\"%s\", 0x%x)", sound ? (const char *)sound : "", flags);
	return 1;
}
