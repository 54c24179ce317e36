/*
 * Stand-in for kernel32.dll's GetNativeSystemInfo, which Verificando calls through DllImport and
 * which can't be had off Windows. Built into a shared library and loaded with LD_PRELOAD (see
 * README.md). It fills the SYSTEM_INFO fields that Verificando reads from this machine: the
 * architecture from uname's machine and the number of processors from sysconf; the rest is zero.
 */
#include <stdint.h>
#include <string.h>
#include <sys/utsname.h>
#include <unistd.h>

typedef struct {
    uint16_t wProcessorArchitecture;
    uint16_t wReserved;
    uint32_t dwPageSize;
    void *lpMinimumApplicationAddress;
    void *lpMaximumApplicationAddress;
    uintptr_t dwActiveProcessorMask;
    uint32_t dwNumberOfProcessors;
    uint32_t dwProcessorType;
    uint32_t dwAllocationGranularity;
    uint16_t wProcessorLevel;
    uint16_t wProcessorRevision;
} SYSTEM_INFO;

void GetNativeSystemInfo(SYSTEM_INFO *info)
{
    struct utsname name;

    memset(info, 0, sizeof *info);
    info->wProcessorArchitecture = 0xFFFF;
    if (uname(&name) == 0) {
        if (strcmp(name.machine, "x86_64") == 0)
            info->wProcessorArchitecture = 9;
        else if (strlen(name.machine) == 4 && name.machine[0] == 'i' && name.machine[1] >= '3' &&
                 name.machine[1] <= '6' && strcmp(name.machine + 2, "86") == 0)
            info->wProcessorArchitecture = 0;
        else if (strcmp(name.machine, "aarch64") == 0)
            info->wProcessorArchitecture = 12;
        else if (strncmp(name.machine, "arm", 3) == 0)
            info->wProcessorArchitecture = 5;
    }
    info->dwNumberOfProcessors = (uint32_t)sysconf(_SC_NPROCESSORS_ONLN);
}
