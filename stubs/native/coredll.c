/* Stand-in for the Windows CE core library coredll.dll, built as libcoredll.so: only the
 * functions the parts import, written from their callers in this repository. There is no other
 * window on this desktop and no sound device. */
#include <stdint.h>
#include <stddef.h>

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

/* A device sound path; there is nothing to play it on, so the call succeeds silently. */
int PlaySound(const void *sound, void *hModule, int flags)
{
    return 1;
}
