/* Stand-in for the Windows CE core library coredll.dll, built as libcoredll.so: only the
 * functions the parts import, written from their callers in this repository. Windows are the
 * X windows on the program's display (DISPLAY), through libX11 loaded at run time as Mono's
 * WinForms loads it (no display or no libX11: no window is found). The Fn key is held as the
 * FnKey line of settings.txt in the device data folder says. There is no sound device. */
#include <stdint.h>
#include <stddef.h>
#include <string.h>
#include <stdio.h>
#include "DeviceData.h"

/* The libX11 calls used, in the order of their names below (no X11 headers needed to build). */
static struct {
    void *(*XOpenDisplay)(const char *);
    unsigned long (*XDefaultRootWindow)(void *);
    unsigned long (*XInternAtom)(void *, const char *, int);
    int (*XQueryTree)(void *, unsigned long, unsigned long *, unsigned long *, unsigned long **, unsigned int *);
    int (*XGetWindowProperty)(void *, unsigned long, unsigned long, long, long, int, unsigned long,
                              unsigned long *, int *, unsigned long *, unsigned long *, unsigned char **);
    int (*XFree)(void *);
    int (*XRaiseWindow)(void *, unsigned long);
    int (*XMapRaised)(void *, unsigned long);
    int (*XFlush)(void *);
} x;
static const char *xNames[] = { "XOpenDisplay", "XDefaultRootWindow", "XInternAtom", "XQueryTree",
    "XGetWindowProperty", "XFree", "XRaiseWindow", "XMapRaised", "XFlush" };

/* The program's display, opened on first use; NULL when there is none or no libX11. */
static void *xdisplay(void)
{
    static void *display;
    void *lib;
    size_t i;
    if (display == NULL && (lib = dlopen("libX11.so.6", RTLD_LAZY)) != NULL)
    {
        for (i = 0; i < sizeof(xNames) / sizeof(xNames[0]); i++)
            if ((((void **)&x)[i] = dlsym(lib, xNames[i])) == NULL)
                return NULL;
        display = x.XOpenDisplay(NULL);
    }
    return display;
}

/* A caller's string in UTF-8. The CharSet.Unicode declarations pass UTF-16, as the Compact
 * Framework passed every string (taken so when the second byte is 0 and the first is not);
 * the others pass 8-bit text, as Mono marshals them (UTF-8). */
static void utf8(const void *s, char *out, size_t size)
{
    const uint16_t *w = (const uint16_t *)s;
    size_t n = 0;
    uint32_t c;
    if (((const char *)s)[0] == 0 || ((const char *)s)[1] != 0)
    {
        snprintf(out, size, "%s", (const char *)s);
        return;
    }
    for (; *w != 0 && n + 4 < size; w++)
    {
        c = *w;
        if (c >= 0xD800 && c < 0xDC00 && w[1] >= 0xDC00 && w[1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (*++w - 0xDC00);
        if (c < 0x80)
            out[n++] = c;
        else
        {
            static const unsigned char lead[] = { 0, 0xC0, 0xE0, 0xF0 };
            int tail = c < 0x800 ? 1 : c < 0x10000 ? 2 : 3;
            out[n++] = lead[tail] | (c >> (6 * tail));
            while (tail-- > 0)
                out[n++] = 0x80 | ((c >> (6 * tail)) & 0x3F);
        }
    }
    out[n] = 0;
}

/* The window under parent titled title (_NET_WM_NAME, in UTF-8 as Mono's WinForms sets it on
 * each form, else WM_NAME), 0 when none. Titled windows are the programs' top-level windows and
 * their controls are not searched; untitled ones (a window manager's frames) are. */
static unsigned long find(void *display, unsigned long parent, const unsigned long *names, const char *title)
{
    unsigned long root, up, *children, type, count, after, found = 0;
    unsigned int childCount, i, j;
    unsigned char *name;
    int format;
    if (!x.XQueryTree(display, parent, &root, &up, &children, &childCount))
        return 0;
    for (i = 0; i < childCount && found == 0; i++)
    {
        for (j = 0; j < 2; j++)
            if (x.XGetWindowProperty(display, children[i], names[j], 0, 1024, 0, 0, &type, &format,
                                     &count, &after, &name) == 0 && type != 0)
                break;
        if (j == 2)
            found = find(display, children[i], names, title);
        else
        {
            if (count == strlen(title) && memcmp(name, title, count) == 0)
                found = children[i];
            x.XFree(name);
        }
    }
    if (children != NULL)
        x.XFree(children);
    return found;
}

/* A program's top-level window with that title, as its X window id. The class is taken as the
 * callers pass it and not compared; the scanner emulator that 001, 003 and 009 look for does not
 * run here, so no window bears its title. */
void *FindWindowW(const void *className, const void *windowName)
{
    void *display = xdisplay();
    unsigned long names[2];
    char title[1024];
    if (display == NULL || windowName == NULL)
        return NULL;
    names[0] = x.XInternAtom(display, "_NET_WM_NAME", 0);
    names[1] = 39; /* WM_NAME */
    utf8(windowName, title, sizeof(title));
    return (void *)find(display, x.XDefaultRootWindow(display), names, title);
}

intptr_t SendMessage(void *hWnd, unsigned int msg, uintptr_t wParam, intptr_t lParam)
{
    return 0;
}

/* Raises the window found above. */
int SetForegroundWindow(void *hWnd)
{
    void *display = xdisplay();
    if (display == NULL || hWnd == NULL)
        return 0;
    x.XRaiseWindow(display, (unsigned long)hWnd);
    x.XFlush(display);
    return 1;
}

/* Shows (maps) and raises the window found above. */
int ShowWindow(void *hWnd, int nCmdShow)
{
    void *display = xdisplay();
    if (display == NULL || hWnd == NULL)
        return 0;
    x.XMapRaised(display, (unsigned long)hWnd);
    x.XFlush(display);
    return 1;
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
