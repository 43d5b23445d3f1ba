/* Stand-in for Windows Mobile's coredll.dll (the device can't be had here), built to
 * libcoredll.so. Only the entries that Alarm Manager calls; each tells on stderr what it was
 * asked to do, and nothing is played or powered. */
#include <stdio.h>

#define SND_ASYNC 0x1
#define SND_LOOP 0x8
#define SND_PURGE 0x40
#define SND_FILENAME 0x20000

int PlaySoundW(const char *name, void *module, int flags)
{
    if (name == NULL || (flags & SND_PURGE))
        fprintf(stderr, "PlaySoundW: stop\n");
    else
        fprintf(stderr, "PlaySoundW: play %s (%s%s%s)\n", name, (flags & SND_FILENAME) ? "file" : "alias",
                (flags & SND_ASYNC) ? ", async" : ", sync", (flags & SND_LOOP) ? ", loop" : "");
    return 1;
}

void *SetPowerRequirement(const char *device, int state, unsigned flags, void *system, unsigned system_flags)
{
    fprintf(stderr, "SetPowerRequirement: %s to D%d (flags %u)\n", device, state, flags);
    return (void *)1;
}

unsigned ReleasePowerRequirement(void *request)
{
    fprintf(stderr, "ReleasePowerRequirement: %p\n", request);
    return 0;
}
