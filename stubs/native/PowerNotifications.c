/* Stand-in for the power notification library PowerNotifications.dll, built as
 * libPowerNotifications.so: only the functions the parts import, written from their callers in
 * this repository. This desktop never suspends, so no resume message is sent. */
#include <stddef.h>

int RequestResumeNotificationByMessage(void *hWnd)
{
    return hWnd != NULL;
}

int StopResumeNotification(void)
{
    return 1;
}
