/* Stand-in for the device SDK library AT320ComSDK.dll, built as libAT320ComSDK.so: only the
 * function the parts import, written from its callers in this repository. Whether the Fn key is
 * held comes from the FnKey line of settings.txt in the device data folder. */
#include "DeviceData.h"

/* Reads whether the Fn key is held (FnKey=1). Returns 1 (success). */
int KbdGetFunKey(int *pKey)
{
    *pKey = DeviceSetting("FnKey", 0) == 1;
    return 1;
}
