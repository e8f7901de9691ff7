/* Stand-in for Windows' link from .bat files to %ComSpec%, preloaded into mono with LD_PRELOAD.
   While ComSpec is set, a readable .bat counts as runnable, and running it runs %ComSpec% /c script. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>

static int is_bat(const char *path)
{
    size_t n = path ? strlen(path) : 0;
    return getenv("ComSpec") && n > 4 && strcasecmp(path + n - 4, ".bat") == 0;
}

int access(const char *path, int mode)
{
    int (*real)(const char *, int) = dlsym(RTLD_NEXT, "access");
    return real(path, is_bat(path) && (mode & X_OK) ? R_OK : mode);
}

int execve(const char *path, char *const argv[], char *const envp[])
{
    int (*real)(const char *, char *const[], char *const[]) = dlsym(RTLD_NEXT, "execve");
    char *shell = getenv("ComSpec");
    char *const script[] = { shell, "/c", (char *)path, NULL };
    return is_bat(path) ? real(shell, script, envp) : real(path, argv, envp);
}
