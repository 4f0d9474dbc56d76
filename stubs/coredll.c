/* Stand-in for Windows CE's coredll.dll: the power and clock calls Program.vb declares.
   The clock is this machine's, moved by the offset that Set*Time leaves; the offset is kept in
   the file coredll.clock of the current folder, as the unit's real-time clock keeps its time. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdint.h>
#include <time.h>

typedef struct { uint16_t wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds; } SYSTEMTIME;

static const char *clock_file = "coredll.clock";

void *SetPowerRequirement(void *device, int deviceState, int deviceFlags, void *systemState, int stateFlags) { return (void *)1; }
int ReleasePowerRequirement(void *handle) { return 0; }

static long long offset(void) {
    long long o = 0;
    FILE *f = fopen(clock_file, "r");
    if (f) { if (fscanf(f, "%lld", &o) != 1) o = 0; fclose(f); }
    return o;
}

static void get(SYSTEMTIME *t, int local) {
    struct timespec ts;
    struct tm tm;
    clock_gettime(CLOCK_REALTIME, &ts);
    time_t s = ts.tv_sec + offset();
    if (local) localtime_r(&s, &tm); else gmtime_r(&s, &tm);
    t->wYear = tm.tm_year + 1900; t->wMonth = tm.tm_mon + 1; t->wDayOfWeek = tm.tm_wday; t->wDay = tm.tm_mday;
    t->wHour = tm.tm_hour; t->wMinute = tm.tm_min; t->wSecond = tm.tm_sec; t->wMilliseconds = ts.tv_nsec / 1000000;
}

static unsigned set(const SYSTEMTIME *t, int local) {
    struct tm tm = {0};
    tm.tm_year = t->wYear - 1900; tm.tm_mon = t->wMonth - 1; tm.tm_mday = t->wDay;
    tm.tm_hour = t->wHour; tm.tm_min = t->wMinute; tm.tm_sec = t->wSecond; tm.tm_isdst = -1;
    time_t wanted = local ? mktime(&tm) : timegm(&tm);
    if (wanted == (time_t)-1) return 0;
    FILE *f = fopen(clock_file, "w");
    if (!f) return 0;
    fprintf(f, "%lld\n", (long long)(wanted - time(NULL)));
    fclose(f);
    return 1;
}

unsigned GetLocalTime(SYSTEMTIME *t) { get(t, 1); return 1; }
unsigned GetSystemTime(SYSTEMTIME *t) { get(t, 0); return 1; }
unsigned SetLocalTime(const SYSTEMTIME *t) { return set(t, 1); }
unsigned SetSystemTime(const SYSTEMTIME *t) { return set(t, 0); }
