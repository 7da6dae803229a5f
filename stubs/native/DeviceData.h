/* How the native stand-ins find the device data folder, as stubs/DeviceData.cs does: the folder
 * DEVICE_DATA names, else device-data beside the library (the build copies both beside every
 * program). dladdr is a GNU extension, which the build turns on. */
#include <dlfcn.h>
#include <limits.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

/* The data folder's path into out (PATH_MAX characters). */
static inline void DeviceFolder(char *out)
{
    Dl_info info;
    const char *env = getenv("DEVICE_DATA");
    if (env && *env) {
        snprintf(out, PATH_MAX, "%s", env);
    } else if (dladdr((void *)DeviceFolder, &info) && strrchr(info.dli_fname, '/')) {
        snprintf(out, PATH_MAX, "%.*s/device-data", (int)(strrchr(info.dli_fname, '/') - info.dli_fname), info.dli_fname);
    } else {
        snprintf(out, PATH_MAX, "device-data");
    }
}

/* The number on the name=value line of settings.txt there, or fallback without one. */
static inline int DeviceSetting(const char *name, int fallback)
{
    char dir[PATH_MAX], path[PATH_MAX + 16], line[256], key[64];
    int value = fallback, v;
    FILE *f;

    DeviceFolder(dir);
    snprintf(path, sizeof path, "%s/settings.txt", dir);
    if (!(f = fopen(path, "r"))) return fallback;
    while (fgets(line, sizeof line, f))
        if (sscanf(line, " %63[^= \t] = %d", key, &v) == 2 && !strcmp(key, name))
            value = v;
    fclose(f);
    return value;
}
