/* Stand-in for the desktop's "open this document" (Windows' file associations), preloaded
 * (LD_PRELOAD) into the programs' runs. Mono runs Process.Start(<document>) as a program: it
 * refuses a file without execute permission, and Mono 6.8 never reaches its xdg-open fallback.
 * For a document (a regular file with an extension and no execute bit) this library lets Mono's
 * execute check pass and turns the exec of the document into the opener that DOCUMENT_OPENER
 * names, with the document as its argument. Nothing changes while DOCUMENT_OPENER is unset. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>

static int is_document(const char *path)
{
    struct stat st;
    const char *dot = strrchr(path, '.'), *slash = strrchr(path, '/');
    return getenv("DOCUMENT_OPENER") && dot && (!slash || dot > slash) && stat(path, &st) == 0
        && S_ISREG(st.st_mode) && !(st.st_mode & (S_IXUSR | S_IXGRP | S_IXOTH));
}

int access(const char *path, int mode)
{
    static int (*real_access)(const char *, int);
    if (!real_access) real_access = (int (*)(const char *, int))dlsym(RTLD_NEXT, "access");
    if ((mode & X_OK) && is_document(path)) return real_access(path, mode & ~X_OK);
    return real_access(path, mode);
}

int execve(const char *path, char *const argv[], char *const envp[])
{
    static int (*real_execve)(const char *, char *const[], char *const[]);
    if (!real_execve) real_execve = (int (*)(const char *, char *const[], char *const[]))dlsym(RTLD_NEXT, "execve");
    if (is_document(path)) {
        char *opener = getenv("DOCUMENT_OPENER");
        char *const args[] = { opener, (char *)path, NULL };
        return real_execve(opener, args, envp);
    }
    return real_execve(path, argv, envp);
}
