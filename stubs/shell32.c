/* Stand-in for shell32's ShellExecuteA, the Windows shell (Windows only), built as
   libshell32.so beside USBremove.exe. It records the call (operation, file, parameters; see
   record.h) and returns 42: above 32 is success. */
#include "record.h"

int ShellExecuteA(int window, const char *operation, const char *file, const char *parameters, const char *directory, int showCommand)
{
    record("shell32 ShellExecute %s %s %s", operation, file, parameters);
    return 42;
}
