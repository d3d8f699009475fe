/* Stand-in for the Windows Mobile device's aygshell.dll, built as libaygshell.so.
   SndSetSound records the event and the sound type that it is given, as "event type", in a state
   file, replacing what was there: the path in SOUND_STATE_FILE, or sound-state.txt in the temp
   folder (TMPDIR, else /tmp). */
#include <stdio.h>
#include <stdlib.h>

/* As Mono marshals SetProfile's SNDFILEINFO: two 260-character ANSI strings, then the type. */
typedef struct {
    char szPathName[260];
    char szDisplayName[260];
    int sstType;
} SNDFILEINFO;

/* SND_SOUNDTYPE's order */
static const char *sound_types[] = { "On", "File", "Vibrate", "None" };

unsigned int SndSetSound(int seSoundEvent, SNDFILEINFO *pSoundFileInfo, int fSuppressUI)
{
    char path[4096];
    const char *file = getenv("SOUND_STATE_FILE");
    FILE *f;
    int type = pSoundFileInfo->sstType;

    if (file == NULL || *file == '\0') {
        const char *tmp = getenv("TMPDIR");
        snprintf(path, sizeof path, "%s/sound-state.txt", tmp != NULL && *tmp != '\0' ? tmp : "/tmp");
        file = path;
    }
    f = fopen(file, "w");
    if (f == NULL)
        return 1;
    fprintf(f, "%d %s\n", seSoundEvent, type >= 0 && type < 4 ? sound_types[type] : "?");
    fclose(f);
    return 0;
}
