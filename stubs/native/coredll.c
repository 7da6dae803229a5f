/* Stand-in for the Windows CE core library coredll.dll, built as libcoredll.so: only the
 * functions the parts import, written from their callers in this repository. There is no other
 * window on this desktop and no sound device. */
#include <stdint.h>
#include <stddef.h>
#include <stdio.h>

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

/* The HAL's common IOCTL (CTL_CODE(FILE_DEVICE_HAL, 0xFC8, METHOD_BUFFERED, FILE_ANY_ACCESS)),
 * whose input is { int command; unsigned in; unsigned out }: command 2 switches the GPS receiver's
 * power (in = 1 on, 0 off), command 0 reads the key hook state into out (no Fn key is held on
 * this desktop). Anything else is refused, as by a HAL without that handler. */
typedef struct { int32_t ComIoctl; uint32_t dwInBuf; uint32_t dwOutBuf; } COMMONCTL;

static uint32_t gpsPower = 0;

int KernelIoControl(uint32_t code, void *inBuf, uint32_t inBufSize, void *outBuf, int outBufSize,
                    int *bytesReturned)
{
    COMMONCTL *control = (COMMONCTL *)inBuf;
    if (code != 0x01013F20 || control == NULL || inBufSize < sizeof(COMMONCTL))
        return 0;
    switch (control->ComIoctl)
    {
    case 2:
        gpsPower = control->dwInBuf != 0;
        fprintf(stderr, "GPS power %s\n", gpsPower ? "on" : "off");
        return 1;
    case 0:
        control->dwOutBuf = 0;
        return 1;
    }
    return 0;
}
