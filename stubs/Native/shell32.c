/* Stand-in for the Windows shell (shell32.dll) as libshell32.so: SHChangeNotify only logs the
   call (see calllog.h), since there is no shell here to redraw its icons. */
#include "calllog.h"

void SHChangeNotify(long eventId, long flags, void *item1, void *item2)
{
	call_log("SHChangeNotify(0x%08x, 0x%x, %p, %p)", (unsigned)eventId, (unsigned)flags, item1, item2);
}
