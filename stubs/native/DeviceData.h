/* How the native stand-ins find the device data folder, as stubs/DeviceData.cs does: the folder
 * DEVICE_DATA names, else device-data beside the library (the build copies both beside every
 * program). dladdr is a GNU extension, which the build turns on. */
#include <dlfcn.h>
#include <limits.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

/* The number on the name=value line of settings.txt there, or fallback without one. */
static int DeviceSetting(const char *name, int fallback)
{
    Dl_info info;
    char path[PATH_MAX + 32], line[256], key[64];
    const char *dir = getenv("DEVICE_DATA");
    int value = fallback, v;
    FILE *f;

    if (dir && *dir)
        snprintf(path, sizeof path, "%s/settings.txt", dir);
    else if (dladdr((void *)DeviceSetting, &info) && strrchr(info.dli_fname, '/'))
        snprintf(path, sizeof path, "%.*s/device-data/settings.txt", (int)(strrchr(info.dli_fname, '/') - info.dli_fname), info.dli_fname);
    else
        snprintf(path, sizeof path, "device-data/settings.txt");
    if (!(f = fopen(path, "r"))) return fallback;
    while (fgets(line, sizeof line, f))
        if (sscanf(line, " %63[^= \t] = %d", key, &v) == 2 && !strcmp(key, name))
            value = v;
    fclose(f);
    return value;
}
