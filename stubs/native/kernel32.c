/* Stand-in for the kernel32 functions that VELNEZA declares (Windows DLLs do not exist under
   Mono); VELNEZA.exe.config maps "kernel32" to this libkernel32.so. Only the called ones. */
#include <stdlib.h>
#include <string.h>
#include <time.h>

/* Milliseconds since the system started. */
int GetTickCount(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return (int)(t.tv_sec * 1000 + t.tv_nsec / 1000000);
}

/* No speaker here: waits the tone's duration, as the real call does. */
int Beep(int freq, int duration_ms)
{
    struct timespec t = { duration_ms / 1000, (duration_ms % 1000) * 1000000L };
    (void)freq;
    nanosleep(&t, NULL);
    return 1;
}

/* The Windows folder is WINDIR when it is set, else C:\Windows (which does not exist here). */
long GetWindowsDirectoryA(char *buffer, int *size)
{
    const char *dir = getenv("WINDIR") ? getenv("WINDIR") : "C:\\Windows";
    (void)size;
    strcpy(buffer, dir);
    return (long)strlen(dir);
}
