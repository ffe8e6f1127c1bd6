/*
 * Stand-in for FZ-VBSupport.dll, the controller's remote-operation library (the controller is a
 * device that is not here). Built as a shared library under that file name. It answers from the
 * plain settings file FZ-VBSupport.ini beside it, one Key=Value a line; a key that the file lacks
 * gives the error status -1. Paths under C:\Data\ map into the folder named by DataDir (relative
 * to the settings file), which the FTP stand-in serves too; macro lines sent with
 * SetSystemData2("Macro_IO", "Direct", ...) are appended to Macro.log there.
 * Strings cross as UTF-16, as the delegates of FZ_VBSupport.vb marshal them.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>

typedef uint16_t wchar16;

struct name { int kind; const char *name; };

static const struct name systemInfoNames[] = {
    {4, "ControllerModel"}, {7, "SoftwareID"}, {9, "HardwareID"}, {0, NULL}};
static const struct name versionNames[] = {
    {100, "LocalType"}, {101, "LocalVersion"}, {102, "LocalCreateDate"},
    {121, "LocalCameraDriverVersion"}, {125, "LocalCameraFPGAVersion"},
    {131, "LocalEcatDriverVersion"}, {135, "LocalEcatFpgaVersion"}, {0, NULL}};
static const struct name pathNames[] = {
    {0, "Root"}, {1, "DataStorage"}, {2, "SettingData"}, {3, "SettingDataRoot"},
    {10, "CoreRAPath"}, {10000, "SceneGroupData"}, {0, NULL}};

static const char *nameOf(const struct name *table, int kind)
{
    for (; table->name != NULL; table++) {
        if (table->kind == kind) {
            return table->name;
        }
    }
    return "";
}

/* The folder of this library, with its trailing slash. */
static void ownFolder(char *folder, size_t size)
{
    Dl_info info;
    dladdr((void *)ownFolder, &info);
    snprintf(folder, size, "%s", info.dli_fname);
    char *slash = strrchr(folder, '/');
    if (slash != NULL) {
        slash[1] = '\0';
    } else {
        folder[0] = '\0';
    }
}

static int lookup(const char *key, char *value, size_t size)
{
    char path[4096], line[4096];
    int ret = -1;
    size_t length = strlen(key);

    ownFolder(path, sizeof path);
    strncat(path, "FZ-VBSupport.ini", sizeof path - strlen(path) - 1);
    FILE *file = fopen(path, "r");
    if (file == NULL) {
        return -1;
    }
    while (ret != 0 && fgets(line, sizeof line, file) != NULL) {
        line[strcspn(line, "\r\n")] = '\0';
        if (strncasecmp(line, key, length) == 0 && line[length] == '=') {
            snprintf(value, size, "%s", line + length + 1);
            ret = 0;
        }
    }
    fclose(file);
    return ret;
}

static void toUtf8(const wchar16 *text, char *out, size_t size)
{
    size_t n = 0;
    for (; *text != 0 && n + 4 < size; text++) {
        if (*text < 0x80) {
            out[n++] = (char)*text;
        } else if (*text < 0x800) {
            out[n++] = (char)(0xC0 | (*text >> 6));
            out[n++] = (char)(0x80 | (*text & 0x3F));
        } else {
            out[n++] = (char)(0xE0 | (*text >> 12));
            out[n++] = (char)(0x80 | ((*text >> 6) & 0x3F));
            out[n++] = (char)(0x80 | (*text & 0x3F));
        }
    }
    out[n] = '\0';
}

/* Writes at most capacity characters and the terminating 0. */
static void toUtf16(const char *text, wchar16 *out, size_t capacity)
{
    const unsigned char *p = (const unsigned char *)text;
    size_t n = 0;
    while (*p != 0 && n < capacity) {
        if (*p < 0x80) {
            out[n++] = *p++;
        } else if (*p < 0xE0 && p[1] != 0) {
            out[n++] = (wchar16)(((p[0] & 0x1F) << 6) | (p[1] & 0x3F));
            p += 2;
        } else if (p[1] != 0 && p[2] != 0) {
            out[n++] = (wchar16)(((p[0] & 0x0F) << 12) | ((p[1] & 0x3F) << 6) | (p[2] & 0x3F));
            p += 3;
        } else {
            break;
        }
    }
    out[n] = 0;
}

static int lookupText(const char *key, wchar16 *out, size_t capacity)
{
    char value[4096];
    if (lookup(key, value, sizeof value) != 0) {
        return -1;
    }
    toUtf16(value, out, capacity);
    return 0;
}

/* Maps C:\Data\... into DataDir; any other path stays as it is. */
static void localPath(const wchar16 *windowsPath, char *out, size_t size)
{
    char path[4096], dataDir[4096], folder[4096];
    toUtf8(windowsPath, path, sizeof path);
    if (strncasecmp(path, "C:\\Data\\", 8) != 0 || lookup("DataDir", dataDir, sizeof dataDir) != 0) {
        snprintf(out, size, "%s", path);
        return;
    }
    ownFolder(folder, sizeof folder);
    snprintf(out, size, "%s%s/%s", dataDir[0] == '/' ? "" : folder, dataDir, path + 8);
    for (char *p = out; *p != '\0'; p++) {
        if (*p == '\\') {
            *p = '/';
        }
    }
}

static void identKey(const wchar16 *ident0, const wchar16 *ident1, char *key, size_t size)
{
    char part0[256], part1[256];
    toUtf8(ident0, part0, sizeof part0);
    toUtf8(ident1, part1, sizeof part1);
    snprintf(key, size, "%s/%s", part0, part1);
}

int GetSystemInfo2(int kind)
{
    char value[256];
    if (lookup(nameOf(systemInfoNames, kind), value, sizeof value) != 0) {
        return -1;
    }
    return (int)strtol(value, NULL, 0);
}

int _GetSystemData2_0(const wchar16 *ident0, const wchar16 *ident1, wchar16 **data)
{
    char key[512];
    wchar16 *text = malloc(4096 * sizeof(wchar16));
    identKey(ident0, ident1, key, sizeof key);
    if (lookupText(key, text, 4095) != 0) {
        free(text);
        *data = NULL;
        return -1;
    }
    *data = text;
    return 0;
}

int _GetSystemData2_1(wchar16 *data)
{
    free(data);
    return 0;
}

int GetSystemData(const wchar16 *ident0, const wchar16 *ident1, wchar16 *data)
{
    char key[512];
    identKey(ident0, ident1, key, sizeof key);
    return lookupText(key, data, 255);
}

int SetSystemData2(const wchar16 *ident0, const wchar16 *ident1, const wchar16 *data)
{
    char key[512], path[4096], line[8192];
    identKey(ident0, ident1, key, sizeof key);
    if (strcmp(key, "Macro_IO/Direct") != 0) {
        return -1;
    }
    localPath(u"C:\\Data\\Macro.log", path, sizeof path);
    FILE *file = fopen(path, "a");
    if (file == NULL) {
        return -1;
    }
    toUtf8(data, line, sizeof line);
    fprintf(file, "%s\n", line);
    fclose(file);
    return 0;
}

int GetRemoteOperationInfo(int kind, wchar16 *info)
{
    return lookupText(kind == 0 ? "Destination" : "", info, 255);
}

int GetApplicationVersion(int kind, wchar16 *info)
{
    return lookupText(nameOf(versionNames, kind), info, 255);
}

int GetFzPath(int kind, wchar16 *destPath)
{
    return lookupText(nameOf(pathNames, kind), destPath, 1023);
}

int IsExistFile(const wchar16 *fileName)
{
    char path[4096];
    localPath(fileName, path, sizeof path);
    return access(path, F_OK) == 0 ? 1 : 0;
}

int GetFile(const wchar16 *srcFileName, const wchar16 *destFileName)
{
    char src[4096], dest[4096], buffer[8192];
    size_t size;
    localPath(srcFileName, src, sizeof src);
    localPath(destFileName, dest, sizeof dest);
    FILE *in = fopen(src, "rb");
    if (in == NULL) {
        return -1;
    }
    FILE *out = fopen(dest, "wb");
    if (out == NULL) {
        fclose(in);
        return -1;
    }
    while ((size = fread(buffer, 1, sizeof buffer, in)) > 0) {
        fwrite(buffer, 1, size, out);
    }
    fclose(in);
    fclose(out);
    return 0;
}
