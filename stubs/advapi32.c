/* Stand-in for the Service Control Manager functions of Windows' advapi32.dll that
   NativeService calls, built as libadvapi32.so. The services it reports are those
   named in the arguments (ServiceName=Display Name) of every running process whose
   executable is named svchost (see svchost.c), all running in that process.
   Strings are UTF-16, as the W functions of Windows take and give them. */
#include <ctype.h>
#include <dirent.h>
#include <errno.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

typedef uint16_t WCHAR;

typedef struct {
    WCHAR *lpServiceName, *lpDisplayName;
    uint32_t dwServiceType, dwCurrentState, dwControlsAccepted, dwWin32ExitCode,
        dwServiceSpecificExitCode, dwCheckPoint, dwWaitHint, dwProcessId, dwServiceFlags;
} ENUM_SERVICE_STATUS_PROCESSW;

#define ERROR_MORE_DATA 234
#define RPC_S_SERVER_UNAVAILABLE 1722
#define SERVICE_ACTIVE 1
#define SERVICE_WIN32_SHARE_PROCESS 0x20
#define SERVICE_RUNNING 4

static int scmanager; /* its address is the one handle given out */

/* Accepts no name, "." or this machine's host name, in any case */
void *OpenSCManagerW(const WCHAR *machine, const WCHAR *database, uint32_t access)
{
    char host[256];
    size_t i;
    (void)database; (void)access;
    if (!machine || !machine[0] || (machine[0] == '.' && !machine[1]))
        return &scmanager;
    if (gethostname(host, sizeof host) == 0) {
        for (i = 0; host[i] && machine[i] < 128 && tolower(host[i]) == tolower(machine[i]); i++)
            ;
        if (!host[i] && !machine[i])
            return &scmanager;
    }
    errno = RPC_S_SERVER_UNAVAILABLE;
    return NULL;
}

int CloseServiceHandle(void *handle)
{
    return handle == &scmanager;
}

/* Writes UTF-8 text s as UTF-16 with its terminator to out (when not NULL); returns the units */
static size_t utf16(const unsigned char *s, size_t n, WCHAR *out)
{
    size_t units = 0;
    const unsigned char *end = s + n;
    while (s < end) {
        uint32_t c = *s++;
        int more = c >= 0xF0 ? 3 : c >= 0xE0 ? 2 : c >= 0xC0 ? 1 : 0;
        if (more)
            c &= 0x3F >> more;
        for (; more && s < end; more--)
            c = c << 6 | (*s++ & 0x3F);
        if (c >= 0x10000) {
            if (out) {
                out[units] = 0xD800 | (c - 0x10000) >> 10;
                out[units + 1] = 0xDC00 | (c & 0x3FF);
            }
            units += 2;
        } else {
            if (out)
                out[units] = c;
            units++;
        }
    }
    if (out)
        out[units] = 0;
    return units + 1;
}

/* Fills buf, size bytes, with the services of every svchost process: the entries from
   its start, their strings from its end. Returns the bytes that all of them need. */
static size_t walk(unsigned char *buf, size_t size, uint32_t *count)
{
    DIR *proc = opendir("/proc");
    struct dirent *d;
    ENUM_SERVICE_STATUS_PROCESSW *entry = (ENUM_SERVICE_STATUS_PROCESSW *)buf;
    WCHAR *top = (WCHAR *)(buf + (size & ~(size_t)1));
    size_t chars = 0, need = 0;
    *count = 0;
    while (proc && (d = readdir(proc))) {
        char path[300], exe[4096], args[65536];
        char *name, *arg, *display;
        ssize_t len;
        FILE *f;
        if (!isdigit((unsigned char)d->d_name[0]))
            continue;
        snprintf(path, sizeof path, "/proc/%s/exe", d->d_name);
        len = readlink(path, exe, sizeof exe - 1);
        if (len < 0)
            continue;
        exe[len] = 0;
        name = strrchr(exe, '/');
        if (strcmp(name ? name + 1 : exe, "svchost"))
            continue;
        snprintf(path, sizeof path, "/proc/%s/cmdline", d->d_name);
        if (!(f = fopen(path, "r")))
            continue;
        len = fread(args, 1, sizeof args - 1, f);
        fclose(f);
        args[len] = 0;
        /* argv[0] is the program; each argument after it is one service */
        for (arg = args + strlen(args) + 1; arg < args + len; arg += strlen(arg) + 1) {
            size_t namelen = strcspn(arg, "=");
            size_t a = utf16((unsigned char *)arg, namelen, NULL);
            display = arg[namelen] ? arg + namelen + 1 : arg;
            chars += a + utf16((unsigned char *)display, strlen(display), NULL);
            need = ++*count * sizeof *entry + chars * sizeof(WCHAR);
            if (need > size)
                continue;
            entry = (ENUM_SERVICE_STATUS_PROCESSW *)buf + *count - 1;
            memset(entry, 0, sizeof *entry);
            entry->lpServiceName = top - chars;
            entry->lpDisplayName = top - chars + a;
            utf16((unsigned char *)arg, namelen, entry->lpServiceName);
            utf16((unsigned char *)display, strlen(display), entry->lpDisplayName);
            entry->dwServiceType = SERVICE_WIN32_SHARE_PROCESS;
            entry->dwCurrentState = SERVICE_RUNNING;
            entry->dwProcessId = atoi(d->d_name);
        }
    }
    if (proc)
        closedir(proc);
    return need;
}

int EnumServicesStatusExW(void *handle, int level, uint32_t type, uint32_t state, unsigned char *services,
    uint32_t size, uint32_t *needed, uint32_t *returned, uint32_t *resume, const WCHAR *group)
{
    uint32_t count = 0;
    /* Every service known here is running, so asked for inactive ones it reports none */
    size_t need = state & SERVICE_ACTIVE ? walk(services, size, &count) : 0;
    (void)handle; (void)level; (void)type; (void)resume; (void)group;
    *returned = 0;
    *needed = need;
    if (need > size) {
        errno = ERROR_MORE_DATA;
        return 0;
    }
    *returned = count;
    *needed = 0;
    return 1;
}
