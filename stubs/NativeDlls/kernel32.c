/* Stand-in for the Windows system DLL kernel32, built as libkernel32.so (Mono loads DllImport("kernel32")
   and Declare ... Lib "kernel32" under that name). Only the functions that the parts call:
   GlobalMemoryStatusEx (024 openCameraCtrl, the memory check before playing), Sleep (036 and 017
   sysFunctions) and GetLocaleInfoA with LOCALE_SENGLANGUAGE (024 winAPICalls.GetLocaleString).
   The memory figures come from /proc/meminfo, or from a file in its format that the environment variable
   KERNEL32_MEMINFO names (set by a test only, to give 024 a low figure). */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

typedef struct {
    unsigned int dwLength;
    unsigned int dwMemoryLoad;
    unsigned long long ullTotalPhys;
    unsigned long long ullAvailPhys;
    unsigned long long ullTotalPageFile;
    unsigned long long ullAvailPageFile;
    unsigned long long ullTotalVirtual;
    unsigned long long ullAvailVirtual;
    unsigned long long ullAvailExtendedVirtual;
} MEMORYSTATUSEX;

/* One "Name: value kB" figure of a /proc file, in bytes; 0 where it is missing. */
static unsigned long long proc_figure(const char *path, const char *name)
{
    char line[256];
    unsigned long long kb = 0;
    size_t len = strlen(name);
    FILE *f = fopen(path, "r");
    if (!f)
        return 0;
    while (fgets(line, sizeof line, f))
        if (strncmp(line, name, len) == 0 && line[len] == ':') {
            kb = strtoull(line + len + 1, NULL, 10);
            break;
        }
    fclose(f);
    return kb * 1024;
}

/* The machine's memory from /proc/meminfo (or KERNEL32_MEMINFO's file); the page file is memory and swap
   together, the virtual figures are the 47-bit user address space of a 64-bit process and what this
   process has not mapped. */
int GlobalMemoryStatusEx(MEMORYSTATUSEX *m)
{
    const char *info = getenv("KERNEL32_MEMINFO") ? getenv("KERNEL32_MEMINFO") : "/proc/meminfo";
    unsigned long long swapTotal, swapFree;
    if (!m || m->dwLength != sizeof(MEMORYSTATUSEX))
        return 0;
    m->ullTotalPhys = proc_figure(info, "MemTotal");
    if (m->ullTotalPhys == 0)
        return 0;
    m->ullAvailPhys = proc_figure(info, "MemAvailable");
    swapTotal = proc_figure(info, "SwapTotal");
    swapFree = proc_figure(info, "SwapFree");
    m->dwMemoryLoad = (unsigned int)(100 - m->ullAvailPhys * 100 / m->ullTotalPhys);
    m->ullTotalPageFile = m->ullTotalPhys + swapTotal;
    m->ullAvailPageFile = m->ullAvailPhys + swapFree;
    m->ullTotalVirtual = 1ULL << 47;
    m->ullAvailVirtual = m->ullTotalVirtual - proc_figure("/proc/self/status", "VmSize");
    m->ullAvailExtendedVirtual = 0;
    return 1;
}

void Sleep(unsigned int ms)
{
    struct timespec t = { ms / 1000, (long)(ms % 1000) * 1000000L };
    while (nanosleep(&t, &t) != 0)
        ;
}

#define LOCALE_SENGLANGUAGE 0x1001

/* The English name of the user's language, from the process's locale (LC_ALL, LC_MESSAGES, LANG,
   e.g. "de_DE.UTF-8"); the languages that the parts tell apart, English otherwise. Returns the
   characters written with the terminating null, or the size needed when size is 0, or 0. */
int GetLocaleInfoA(unsigned int locale, unsigned int type, char *data, int size)
{
    static const char *names[][2] = {
        { "de", "German" }, { "es", "Spanish" }, { "it", "Italian" }, { "fr", "French" }
    };
    const char *vars[] = { "LC_ALL", "LC_MESSAGES", "LANG" };
    const char *lang = NULL, *name = "English";
    size_t i, len;
    (void)locale;
    if (type != LOCALE_SENGLANGUAGE)
        return 0;
    for (i = 0; i < 3 && !lang; i++) {
        lang = getenv(vars[i]);
        if (lang && !*lang)
            lang = NULL;
    }
    for (i = 0; lang && i < sizeof names / sizeof names[0]; i++)
        if (strncmp(lang, names[i][0], 2) == 0)
            name = names[i][1];
    len = strlen(name) + 1;
    if (size == 0)
        return (int)len;
    if (!data || (size_t)size < len)
        return 0;
    memcpy(data, name, len);
    return (int)len;
}
