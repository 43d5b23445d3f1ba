/* Stand-in for PocketOutlook.dll's scheduling entries (the device's notification service can't
 * be had here), built to libPocketOutlook.so. Only the entries that Alarm Manager calls; each
 * tells on stderr what it was asked, and nothing is scheduled. The eight numbers are a
 * SYSTEMTIME: year, month, day of week, day, hour, minute, second, millisecond. */
#include <stdio.h>

int __CeRunAppAtTime(const char *app, int year, int month, int day_of_week, int day, int hour,
                     int minute, int second, int ms)
{
    fprintf(stderr, "__CeRunAppAtTime: %s at %04d-%02d-%02d %02d:%02d:%02d.%03d (day of week %d)\n",
            app, year, month, day, hour, minute, second, ms, day_of_week);
    return 1;
}

int __CeClearRunAppAtTime(const char *app)
{
    fprintf(stderr, "__CeClearRunAppAtTime: %s\n", app);
    return 1;
}
