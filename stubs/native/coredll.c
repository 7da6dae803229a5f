/* Stand-in for the Windows CE core library coredll.dll, built as libcoredll.so: only the
 * functions the parts import, written from their callers in this repository. There is no other
 * window on this desktop and no sound device. */
#include <stdint.h>
#include <stddef.h>
#include <string.h>

/* No other window of that class runs here, so a single-instance check finds none. */
void *FindWindowW(const void *className, const void *windowName)
{
    return NULL;
}

intptr_t SendMessage(void *hWnd, unsigned int msg, uintptr_t wParam, intptr_t lParam)
{
    return 0;
}

int SetForegroundWindow(void *hWnd)
{
    return hWnd != NULL;
}

int ShowWindow(void *hWnd, int nCmdShow)
{
    return hWnd != NULL;
}

/* A device sound path, or with SND_MEMORY (0x4) a wave image in memory; there is nothing to play
 * it on, so the call succeeds silently when a wave image is a RIFF/WAVE one. */
int PlaySound(const void *sound, void *hModule, int flags)
{
    const char *wave = (const char *)sound;
    if (flags & 0x4)
        return wave != NULL && memcmp(wave, "RIFF", 4) == 0 && memcmp(wave + 8, "WAVE", 4) == 0;
    return 1;
}
