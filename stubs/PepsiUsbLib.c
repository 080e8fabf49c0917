/* Stand-in for PepsiUsbLib.dll, the vendor's USB driver library (Windows only, and it drives a
   device), built under that exact file name beside USBremove.exe. Each export records its call
   with its arguments (see record.h) and returns 1. The decorated export names that the program
   declares, such as __PepsiUsb_RemoveDriver2@0, are mapped to these in App.config. */
#include "record.h"

int PepsiUsb_RemoveDriver2(void)
{
    record("PepsiUsbLib RemoveDriver2");
    return 1;
}

int PepsiUsb_RemoveDriver(void)
{
    record("PepsiUsbLib RemoveDriver");
    return 1;
}

int PepsiUsb_InstallDriver(const char *fullInfPath, const char *fullSysPath)
{
    record("PepsiUsbLib InstallDriver %s %s", fullInfPath, fullSysPath);
    return 1;
}
