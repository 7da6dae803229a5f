/* Stand-in for the Windows CE core library coredll.dll, built as libcoredll.so: only the
 * functions the parts import, written from their callers in this repository. There is no other
 * window on this desktop and no sound device. */
#include <stdint.h>
#include <stddef.h>
#include <string.h>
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

/* A device sound path, or with SND_MEMORY (0x4) a wave image in memory; there is nothing to play
 * it on, so the call succeeds silently when a wave image is a RIFF/WAVE one. */
int PlaySound(const void *sound, void *hModule, int flags)
{
    const char *wave = (const char *)sound;
    if (flags & 0x4)
        return wave != NULL && memcmp(wave, "RIFF", 4) == 0 && memcmp(wave + 8, "WAVE", 4) == 0;
    return 1;
}

#include "DeviceData.h"

/* The HAL's common IOCTL (CTL_CODE(FILE_DEVICE_HAL, 0xFC8, METHOD_BUFFERED, FILE_ANY_ACCESS)),
 * whose input is { int command; unsigned in; unsigned out }: command 2 switches the GPS receiver's
 * power (in = 1 on, 0 off), command 0 reads the key hook state into out (1 while the Fn key is
 * held: the FnKey line of settings.txt in the device data folder). Anything else is refused, as
 * by a HAL without that handler. */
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
        control->dwOutBuf = DeviceSetting("FnKey", 0) == 1;
        return 1;
    }
    return 0;
}
