/*
 * Replacement for UNLHA32.DLL (Windows only), loaded by Mono as libunlha32.so.
 * Only the Unlha() entry point that basLha calls is provided, for its add command
 * ` a [-switches] "ARCHIVE" "FILE"...`: each FILE is handed on to Debian's jlha, run in the file's
 * own folder so that it is stored under its name without folders. The switches beginning with -
 * are UNLHA32's own and are not passed on.
 */
#include <limits.h>
#include <string.h>
#include <unistd.h>
#include <sys/stat.h>
#include "stubrun.h"

#define ERROR_NOT_FIND_FILE 32817
#define ERROR_COMMAND_NAME  32796
#define ERROR_NOT_ARC_FILE  32793
#define ERROR_NOT_FILENAME  32811
#define ERROR_MAKE_ARCHIVE  32832

int Unlha(int hwnd, const char *cmdline, char *output, int size)
{
    char *args[STUB_MAX_ARGS], *names[STUB_MAX_ARGS];
    char archive[PATH_MAX], folder[PATH_MAX];
    char *buf = stub_split(cmdline, args, STUB_MAX_ARGS);
    int count = 0, i, rc = 0;
    struct stat st;

    (void)hwnd;
    if (output != NULL && size > 0)
        output[0] = '\0';
    if (buf == NULL)
        return ERROR_COMMAND_NAME;
    for (i = 1; args[i] != NULL; i++)
        if (args[i][0] != '-')
            names[count++] = args[i];
    if (args[0] == NULL || strcmp(args[0], "a") != 0)
        rc = ERROR_COMMAND_NAME;
    else if (count == 0)
        rc = ERROR_NOT_ARC_FILE;
    else if (count == 1)
        rc = ERROR_NOT_FILENAME;
    if (rc == 0) {
        /* the archive is named from the folder the caller is in, the file from its own folder */
        if (names[0][0] == '/' || getcwd(archive, sizeof archive) == NULL)
            archive[0] = '\0';
        else
            strcat(archive, "/");
        strncat(archive, names[0], sizeof archive - strlen(archive) - 1);
    }
    for (i = 1; rc == 0 && i < count; i++) {
        char *argv[] = {"jlha", "a", archive, NULL, NULL};
        char *slash = strrchr(names[i], '/');

        if (stat(names[i], &st) != 0 || !S_ISREG(st.st_mode)) {
            rc = ERROR_NOT_FIND_FILE;
            break;
        }
        if (slash == NULL) {
            strcpy(folder, ".");
            argv[3] = names[i];
        } else {
            snprintf(folder, sizeof folder, "%.*s", (int)(slash - names[i]) + (slash == names[i]), names[i]);
            argv[3] = slash + 1;
        }
        if (stub_run(argv, folder, output, size) != 0)
            rc = ERROR_MAKE_ARCHIVE;
    }
    free(buf);
    return rc;
}
