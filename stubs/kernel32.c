/*
 * Stand-in for the loader calls of Windows' kernel32.dll (a host library that Linux lacks).
 * Mono sends DllImport("kernel32.dll") to its own process, so this library is loaded with
 * LD_PRELOAD and supplies LoadLibraryEx, GetProcAddress and FreeLibrary over dlopen and dlsym.
 */
#include <dlfcn.h>

void *LoadLibraryEx(const char *fileName, void *reserved, unsigned int flags)
{
    return dlopen(fileName, RTLD_NOW);
}

void *GetProcAddress(void *handle, const char *functionName)
{
    return dlsym(handle, functionName);
}

int FreeLibrary(void *handle)
{
    return dlclose(handle) == 0;
}
