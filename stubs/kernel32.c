/* Stand-in for kernel32.dll's GetSystemTimes, which frmMain reads to work out the CPU load.
 * It reads this machine's times from the first "cpu" line of /proc/stat and hands them on in
 * 100-nanosecond units, with idle time counted inside kernel time as on Windows.
 * Built as libkernel32.so and loaded with LD_PRELOAD: Mono looks kernel32.dll entries up
 * among the process's own symbols. */
#include <stdio.h>
#include <unistd.h>

int GetSystemTimes(long long *idleTime, long long *kernelTime, long long *userTime)
{
    unsigned long long user = 0, nice = 0, system = 0, idle = 0, iowait = 0, irq = 0, softirq = 0;
    long long unit = 10000000LL / sysconf(_SC_CLK_TCK);
    FILE *stat = fopen("/proc/stat", "r");
    if (stat == NULL)
        return 0;
    int read = fscanf(stat, "cpu %llu %llu %llu %llu %llu %llu %llu",
                      &user, &nice, &system, &idle, &iowait, &irq, &softirq);
    fclose(stat);
    if (read < 4)
        return 0;
    *idleTime = (long long)(idle + iowait) * unit;
    *kernelTime = (long long)(system + irq + softirq + idle + iowait) * unit;
    *userTime = (long long)(user + nice) * unit;
    return 1;
}
