/* Stand-in for the power notification library PowerNotifications.dll, built as
 * libPowerNotifications.so: only the functions the parts import, written from their callers in
 * this repository. It keeps the window that asked for resume messages; this desktop never
 * suspends, so none is sent. */
#include <stddef.h>

static void *resumeWindow = NULL;

int RequestResumeNotificationByMessage(void *hWnd)
{
    resumeWindow = hWnd;
    return hWnd != NULL;
}

int StopResumeNotification(void)
{
    resumeWindow = NULL;
    return 1;
}
