/* Records a stand-in's call: one line appended to the file that the setting STANDIN_LOG
   names, else to standard error. */
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>

static void record(const char *format, ...)
{
    const char *name = getenv("STANDIN_LOG");
    FILE *log = name != NULL ? fopen(name, "a") : NULL;
    FILE *out = log != NULL ? log : stderr;
    va_list args;

    va_start(args, format);
    vfprintf(out, format, args);
    va_end(args);
    fputc('\n', out);
    if (log != NULL)
        fclose(log);
}
