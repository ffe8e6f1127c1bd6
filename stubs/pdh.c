/*
 * Stand-in for Windows' pdh.dll (a host library that Linux lacks), built as libpdh.so and found
 * through LD_LIBRARY_PATH. Every call succeeds, so the performance counters read as present.
 */
#include <stdint.h>

uint32_t PdhOpenQuery(const void *dataSource, intptr_t userData, void **query)
{
    *query = (void *)1;
    return 0;
}

uint32_t PdhAddCounter(void *query, const void *fullCounterPath, intptr_t userData, void **counter)
{
    *counter = (void *)1;
    return 0;
}

uint32_t PdhCloseQuery(void *query)
{
    return 0;
}
