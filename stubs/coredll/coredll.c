/*
 * Stand-in for the Windows CE OS libraries coredll.dll and toolhelp.dll, for the panel software run
 * under Mono on Linux. The build copies the one library as libcoredll.so, libCoreDll.so and
 * libtoolhelp.so beside each program and test. Only the calls the code makes, with the parameter
 * types the VB side marshals (strings as Ansi, i.e. UTF-8 char*, as Mono passes them):
 *
 * - DIO port "DIO1:" (DRV_TR4_CB1 DIOBase: CreateFileW, SetFilePointer, ReadFile, WriteFile, CloseHandle):
 *   the bytes of a file, byte N = port N. The file is $COREDLL_DIO1, default DIO1.bin in the working
 *   folder; it is made when missing. SetFilePointer picks the port; reads and writes do not move it
 *   (DRV_TR4_CB1 reads a port, then writes it back); a port past the file's end reads 0. A try sets an input by writing
 *   the byte, e.g. START (port 1, bit &H40):  printf '\x40' | dd of=DIO1.bin bs=1 seek=1 conv=notrunc
 * - Clock (TelroZo frmSystemDateTime: GetLocalTime, SetLocalTime, SetSystemTime): the machine's clock
 *   plus an offset in milliseconds, kept as text in $COREDLL_CLOCK, default coredll_clock.txt in the
 *   working folder, so a date set reads back, in another process too. The machine's clock is untouched.
 * - KernelIoControl with IOCTL_HAL_REBOOT (TelroZo, SlaveMode RebootCEClass): ends the calling program (exit code 0).
 * - FindWindowW, ShowWindow (SplashScreen, the taskbar) and BitBlt (TelroZo screenshot): succeed and do nothing.
 * - toolhelp CreateToolhelp32Snapshot, Process32First, Process32Next, CloseToolhelp32Snapshot and
 *   GetModuleFileName (Updater finds the launcher): processes from /proc; for a Mono process the program
 *   is the first .exe on its command line.
 */
#include <ctype.h>
#include <dirent.h>
#include <errno.h>
#include <fcntl.h>
#include <limits.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>
#include <unistd.h>

#define INVALID_HANDLE_VALUE ((intptr_t)-1)
#define IOCTL_HAL_REBOOT 0x0101003C

static const char *env_or(const char *name, const char *def)
{
    const char *v = getenv(name);
    return v && *v ? v : def;
}

/* ---- DIO port ---- */

intptr_t CreateFileW(const char *name, uint32_t access, uint32_t share, void *sa, uint32_t disposition,
                     uint32_t flags, void *templ)
{
    if (strcmp(name, "DIO1:") != 0) { errno = ENOENT; return INVALID_HANDLE_VALUE; }
    int fd = open(env_or("COREDLL_DIO1", "DIO1.bin"), O_RDWR | O_CREAT, 0666);
    return fd < 0 ? INVALID_HANDLE_VALUE : fd;
}

int32_t CloseHandle(intptr_t h) { return close((int)h) == 0; }

uint32_t SetFilePointer(intptr_t h, int32_t distance, int32_t *high, uint32_t method)
{
    off_t pos = lseek((int)h, distance, SEEK_SET);
    return pos < 0 ? 0xFFFFFFFFu : (uint32_t)pos;
}

int32_t ReadFile(intptr_t h, uint8_t *buf, uint32_t n, uint32_t *done, void *ov)
{
    memset(buf, 0, n);
    if (pread((int)h, buf, n, lseek((int)h, 0, SEEK_CUR)) < 0) { *done = 0; return 0; }
    *done = n;
    return 1;
}

int32_t WriteFile(intptr_t h, const uint8_t *buf, uint32_t n, uint32_t *done, void *ov)
{
    ssize_t w = pwrite((int)h, buf, n, lseek((int)h, 0, SEEK_CUR));
    *done = w < 0 ? 0 : (uint32_t)w;
    return w >= 0;
}

/* ---- clock ---- */

typedef struct { uint16_t year, month, dayOfWeek, day, hour, minute, second, milliseconds; } SYSTEMTIME;

static int64_t now_ms(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_REALTIME, &ts);
    return (int64_t)ts.tv_sec * 1000 + ts.tv_nsec / 1000000;
}

static int64_t read_offset(void)
{
    long long off = 0;
    FILE *f = fopen(env_or("COREDLL_CLOCK", "coredll_clock.txt"), "r");
    if (f) { if (fscanf(f, "%lld", &off) != 1) off = 0; fclose(f); }
    return off;
}

static uint32_t set_clock(const SYSTEMTIME *st, int utc)
{
    struct tm tm = { .tm_year = st->year - 1900, .tm_mon = st->month - 1, .tm_mday = st->day,
                     .tm_hour = st->hour, .tm_min = st->minute, .tm_sec = st->second, .tm_isdst = -1 };
    time_t t = utc ? timegm(&tm) : mktime(&tm);
    if (t == (time_t)-1) return 0;
    FILE *f = fopen(env_or("COREDLL_CLOCK", "coredll_clock.txt"), "w");
    if (!f) return 0;
    fprintf(f, "%lld\n", (long long)((int64_t)t * 1000 + st->milliseconds - now_ms()));
    return fclose(f) == 0;
}

uint32_t GetLocalTime(SYSTEMTIME *st)
{
    int64_t ms = now_ms() + read_offset();
    time_t t = (time_t)(ms / 1000);
    struct tm tm;
    localtime_r(&t, &tm);
    st->year = tm.tm_year + 1900; st->month = tm.tm_mon + 1; st->dayOfWeek = tm.tm_wday; st->day = tm.tm_mday;
    st->hour = tm.tm_hour; st->minute = tm.tm_min; st->second = tm.tm_sec; st->milliseconds = ms % 1000;
    return 1;
}

uint32_t SetLocalTime(const SYSTEMTIME *st) { return set_clock(st, 0); }
uint32_t SetSystemTime(const SYSTEMTIME *st) { return set_clock(st, 1); }

/* ---- reboot, taskbar, screenshot ---- */

int32_t KernelIoControl(int32_t code, void *in, int32_t inSize, void *out, int32_t outSize, int32_t *returned)
{
    if (code == IOCTL_HAL_REBOOT) exit(0);
    return 0;
}

intptr_t FindWindowW(const char *className, const char *windowName) { return 1; }
int32_t ShowWindow(intptr_t hWnd, uint16_t command) { return 1; }
int32_t BitBlt(intptr_t hdc, int32_t x, int32_t y, int32_t w, int32_t h, intptr_t hdcSrc, int32_t xSrc,
               int32_t ySrc, int32_t rop) { return 1; }

/* ---- process list ---- */

typedef struct {
    uint32_t dwSize, cntUsage, th32ProcessID, th32DefaultHeapID, th32ModuleID, cntThreads, th32ParentProcessID;
    int32_t pcPriClassBase;
    uint32_t dwFlags;
    char szExeFile[260];
    uint32_t th32MemoryBase, th32AccessKey;
} PROCESSENTRY;

/* The program file of a process: the first .exe on a Mono process's command line, else /proc/PID/exe. */
static int module_path(int pid, char *out, size_t n)
{
    char p[64], cmd[4096], rel[PATH_MAX + 64], full[PATH_MAX];
    snprintf(p, sizeof p, "/proc/%d/cmdline", pid);
    int fd = open(p, O_RDONLY);
    ssize_t len = fd < 0 ? -1 : read(fd, cmd, sizeof cmd - 1);
    if (fd >= 0) close(fd);
    if (len > 0) cmd[len] = 0;
    for (ssize_t i = 0; i < len; i += strlen(cmd + i) + 1) {
        size_t l = strlen(cmd + i);
        if (l > 4 && strcasecmp(cmd + i + l - 4, ".exe") == 0) {
            if (cmd[i] == '/') snprintf(rel, sizeof rel, "%s", cmd + i);
            else snprintf(rel, sizeof rel, "/proc/%d/cwd/%s", pid, cmd + i);
            if (!realpath(rel, full)) snprintf(full, sizeof full, "%s", cmd + i);
            snprintf(out, n, "%s", full);
            return (int)strlen(out);
        }
    }
    snprintf(p, sizeof p, "/proc/%d/exe", pid);
    len = readlink(p, full, sizeof full - 1);
    if (len <= 0) { if (n) *out = 0; return 0; }
    full[len] = 0;
    snprintf(out, n, "%s", full);
    return (int)strlen(out);
}

int32_t GetModuleFileName(intptr_t hModule, char *buf, int32_t size)
{
    return module_path(hModule ? (int)hModule : getpid(), buf, size);
}

typedef struct { int used, count, next; int *pids; } Snapshot;
static Snapshot snapshots[16];

intptr_t CreateToolhelp32Snapshot(uint32_t flags, uint32_t processId)
{
    for (int s = 0; s < 16; s++) {
        if (snapshots[s].used) continue;
        DIR *d = opendir("/proc");
        if (!d) return INVALID_HANDLE_VALUE;
        Snapshot *sn = &snapshots[s];
        sn->used = 1; sn->count = 0; sn->next = 0; sn->pids = NULL;
        struct dirent *e;
        while ((e = readdir(d))) {
            if (!isdigit((unsigned char)e->d_name[0])) continue;
            if (sn->count % 64 == 0) sn->pids = realloc(sn->pids, (sn->count + 64) * sizeof(int));
            sn->pids[sn->count++] = atoi(e->d_name);
        }
        closedir(d);
        return s + 1;
    }
    errno = EMFILE;
    return INVALID_HANDLE_VALUE;
}

/* static, so that Process32First reaches this copy's snapshot when Mono loads the library under three names */
static int32_t next_entry(intptr_t h, PROCESSENTRY *pe)
{
    Snapshot *sn = &snapshots[h - 1];
    if (sn->next >= sn->count) return 0;
    int pid = sn->pids[sn->next++];
    char path[PATH_MAX];
    memset((char *)pe + sizeof pe->dwSize, 0, sizeof *pe - sizeof pe->dwSize);
    pe->th32ProcessID = pid;
    if (module_path(pid, path, sizeof path) > 0) {
        const char *slash = strrchr(path, '/');
        snprintf(pe->szExeFile, sizeof pe->szExeFile, "%s", slash ? slash + 1 : path);
    } else {
        char p[64];
        snprintf(p, sizeof p, "/proc/%d/comm", pid);
        FILE *f = fopen(p, "r");
        if (f) { if (fgets(pe->szExeFile, sizeof pe->szExeFile, f)) pe->szExeFile[strcspn(pe->szExeFile, "\n")] = 0; fclose(f); }
    }
    return 1;
}

int32_t Process32First(intptr_t h, PROCESSENTRY *pe)
{
    snapshots[h - 1].next = 0;
    return next_entry(h, pe);
}

int32_t Process32Next(intptr_t h, PROCESSENTRY *pe) { return next_entry(h, pe); }

int32_t CloseToolhelp32Snapshot(intptr_t h)
{
    free(snapshots[h - 1].pids);
    snapshots[h - 1] = (Snapshot){ 0 };
    return 1;
}
