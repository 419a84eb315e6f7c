/*
 * Replacement for ZIP32J.DLL (Windows only), loaded by Mono as libzip32j.so.
 * Only the Zip() entry point that basZip declares is provided: the command line is split as a
 * shell would (double quotes group) and handed on to Debian's zip in the current directory.
 */
#include "stubrun.h"

int Zip(void *hwnd, const char *cmdline, char *output, int size)
{
    char *argv[STUB_MAX_ARGS];
    char *buf = stub_split(cmdline, argv + 1, STUB_MAX_ARGS - 1);
    int rc;

    (void)hwnd;
    if (output != NULL && size > 0)
        output[0] = '\0';
    if (buf == NULL)
        return -1;
    argv[0] = "zip";
    rc = stub_run(argv, NULL, output, size);
    free(buf);
    return rc;
}
