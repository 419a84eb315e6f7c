/*
 * Shared by the replacements for ZIP32J.DLL and UNLHA32.DLL: splits a Windows-style command line
 * and runs one of Debian's programs, copying what it prints into the caller's buffer.
 */
#ifndef STUBRUN_H
#define STUBRUN_H

#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <sys/wait.h>

#define STUB_MAX_ARGS 256

/* Splits cmdline into argv (NULL-terminated) as a shell would: blanks separate, double quotes
 * group. Returns the buffer that holds the words, to be freed by the caller. */
static char *stub_split(const char *cmdline, char **argv, int max)
{
    char *buf = malloc(strlen(cmdline) + 1), *out = buf;
    const char *p = cmdline;
    int n = 0;

    if (buf == NULL)
        return NULL;
    while (*p != '\0' && n < max - 1) {
        int quoted = 0;

        while (*p == ' ' || *p == '\t')
            p++;
        if (*p == '\0')
            break;
        argv[n++] = out;
        while (*p != '\0' && (quoted || (*p != ' ' && *p != '\t'))) {
            if (*p == '"')
                quoted = !quoted;
            else
                *out++ = *p;
            p++;
        }
        *out++ = '\0';
    }
    argv[n] = NULL;
    return buf;
}

/* Runs argv[0] (looked up on PATH) in folder (NULL: the current one), appends what it prints to
 * output (never more than size bytes, NUL included) and returns its exit status. */
static int stub_run(char **argv, const char *folder, char *output, int size)
{
    int fd[2], status = -1;
    size_t used = output != NULL && size > 0 ? strlen(output) : 0;
    char chunk[512];
    ssize_t got;
    pid_t pid;

    if (pipe(fd) != 0)
        return -1;
    pid = fork();
    if (pid == 0) {
        dup2(fd[1], 1);
        dup2(fd[1], 2);
        close(fd[0]);
        close(fd[1]);
        if (folder != NULL && chdir(folder) != 0)
            _exit(127);
        execvp(argv[0], argv);
        _exit(127);
    }
    close(fd[1]);
    while ((got = read(fd[0], chunk, sizeof chunk)) > 0) {
        if (output != NULL && size > 0 && used < (size_t)size - 1) {
            size_t take = (size_t)got < (size_t)size - 1 - used ? (size_t)got : (size_t)size - 1 - used;
            memcpy(output + used, chunk, take);
            used += take;
            output[used] = '\0';
        }
    }
    close(fd[0]);
    if (pid < 0 || waitpid(pid, &status, 0) < 0)
        return -1;
    return WIFEXITED(status) ? WEXITSTATUS(status) : -1;
}

#endif
