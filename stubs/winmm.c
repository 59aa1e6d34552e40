/* Stand-in for Windows' winmm.dll, for running under Mono on Linux: not the real DLL.
 * It holds the one member the library calls, PlaySound(name, module, flags). The sound file is
 * handed to sox's `play -q FILE`, and the call waits for it to end (the caller never passes
 * SND_ASYNC). module and flags are not read: the caller always passes a file name.
 * Returns non-zero when play succeeded, zero otherwise.
 * Build: gcc -shared -fPIC -o libwinmm.so winmm.c; Mono finds it as winmm.dll on LD_LIBRARY_PATH. */
#include <errno.h>
#include <spawn.h>
#include <sys/types.h>
#include <sys/wait.h>

extern char **environ;

int PlaySound(const char *name, int module, int flags)
{
    char *argv[] = { "play", "-q", (char *)name, 0 };
    pid_t pid;
    int status;

    (void)module;
    (void)flags;
    if (!name || posix_spawnp(&pid, "play", 0, 0, argv, environ) != 0)
        return 0;
    while (waitpid(pid, &status, 0) < 0)
        if (errno != EINTR)
            return 0;
    return WIFEXITED(status) && WEXITSTATUS(status) == 0;
}
