/* Stand-in for LorvivelUsbLib.dll, the vendor's USB library that the help window's Rescan calls
   (Windows only, and it drives a device), built under that exact file name beside
   USBremove.exe. RemoveDriver records its call (see record.h) and returns 1; App.config maps the
   declared name __LorvivelUsb_RemoveDriver@0 to it. */
#include "record.h"

int LorvivelUsb_RemoveDriver(void)
{
    record("LorvivelUsbLib RemoveDriver");
    return 1;
}
