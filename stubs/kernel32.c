/* Plain stand-in for kernel32 under Mono: built as libkernel32.so, it holds only the four
   functions that CalBase's Tools module declares, done with the C library. */
#include <errno.h>
#include <fcntl.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/utsname.h>
#include <time.h>
#include <unistd.h>

/* Returns the length copied, 0 when the variable is not set, or the size needed with the null. */
int GetEnvironmentVariableA(const char *name, char *buffer, int size)
{
    const char *value = getenv(name);
    int len;

    if (value == NULL) return 0;
    len = (int)strlen(value);
    if (len >= size) return len + 1;
    memcpy(buffer, value, len + 1);
    return len;
}

/* A null value removes the variable. */
int SetEnvironmentVariableA(const char *name, const char *value)
{
    return (value == NULL ? unsetenv(name) : setenv(name, value, 1)) == 0;
}

/* Creates a new empty file path/PRE1A2B.tmp and returns the number used, 0 on failure. CalBase
   always passes unique 0, so this stand-in does only that. */
unsigned int GetTempFileNameA(const char *path, const char *prefix, unsigned int unique, char *buffer)
{
    char name[260];
    size_t n = strlen(path);
    const char *sep = (n > 0 && (path[n - 1] == '/' || path[n - 1] == '\\')) ? "" : "/";
    unsigned int start = (unsigned int)time(NULL) ^ (unsigned int)getpid();
    unsigned int i, number;
    int fd;

    for (i = 0; i < 0x10000; i++) {
        number = (start + i) & 0xFFFF;
        if (number == 0) continue;
        if (snprintf(name, sizeof name, "%s%s%.3s%04X.tmp", path, sep, prefix, number) >= (int)sizeof name)
            return 0;
        fd = open(name, O_CREAT | O_EXCL | O_WRONLY, 0666);
        if (fd >= 0) {
            close(fd);
            strcpy(buffer, name);
            return number;
        }
        if (errno != EEXIST) return 0;
    }
    return 0;
}

typedef struct {
    unsigned int dwOSVersionInfoSize, dwMajorVersion, dwMinorVersion, dwBuildNumber, dwPlatformId;
    char szCSDVersion[128];
} OSVERSIONINFOA;

/* Accepts only the size of OSVERSIONINFOA; the version is the running kernel's release. */
int GetVersionExA(OSVERSIONINFOA *info)
{
    struct utsname un;

    if (info->dwOSVersionInfoSize != sizeof(OSVERSIONINFOA) || uname(&un) != 0) return 0;
    info->dwMajorVersion = info->dwMinorVersion = info->dwBuildNumber = 0;
    sscanf(un.release, "%u.%u.%u", &info->dwMajorVersion, &info->dwMinorVersion, &info->dwBuildNumber);
    info->dwPlatformId = 2;
    info->szCSDVersion[0] = '\0';
    return 1;
}
