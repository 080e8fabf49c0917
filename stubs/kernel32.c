/* Stand-in for kernel32's GetVersionExA (Windows only), built as libkernel32.so beside
   USBremove.exe. It fills the OSVERSIONINFOEXA it is handed from the setting WINDOWS_VERSION,
   "platformId major minor build servicePackMajor" (2 5 1 2600 2 is XP SP2); without the setting
   it returns FALSE and leaves the structure as it was. */
#include <stdio.h>
#include <stdlib.h>

typedef struct {
    unsigned int size, major, minor, build, platform;
    char csdVersion[128];
    unsigned short servicePackMajor, servicePackMinor, suiteMask;
    unsigned char productType, reserved;
} OSVERSIONINFOEXA;

int GetVersionExA(OSVERSIONINFOEXA *info)
{
    const char *setting = getenv("WINDOWS_VERSION");
    unsigned int platform, major, minor, build, servicePack;

    if (setting == NULL || sscanf(setting, "%u %u %u %u %u", &platform, &major, &minor, &build, &servicePack) != 5)
        return 0;
    info->platform = platform;
    info->major = major;
    info->minor = minor;
    info->build = build;
    /* Only the extended structure has room for the service pack number. */
    if (info->size >= sizeof *info)
        info->servicePackMajor = servicePack;
    return 1;
}
