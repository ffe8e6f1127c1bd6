/*
 * Stand-in for Windows' shell32.dll (a host library that Linux lacks), built as libshell32.so and
 * found through LD_LIBRARY_PATH. Emptying the recycle bin succeeds (S_OK).
 */
#include <stdint.h>

uint32_t SHEmptyRecycleBin(void *window, const void *rootPath, uint32_t flags)
{
    return 0;
}
