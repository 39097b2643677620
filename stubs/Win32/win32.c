/*
 * Stand-in for the Windows DLLs the add-in declares (advapi32, kernel32, user32), which don't
 * exist here: only the entry points it calls, with their Win32 meaning and return codes.
 * The registry is one REGEDIT4 text file, named by WIN32_REGISTRY (default ~/.win32-registry.reg),
 * read on each call and rewritten on each change. INI files are read for real; win.ini lies in
 * the registry file's folder. SetWindowPos only reports success: placing windows is the window
 * system's work.
 */
#include <ctype.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>
#include <sys/time.h>

#define ERROR_SUCCESS 0
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_INVALID_HANDLE 6
#define ERROR_MORE_DATA 234
#define REG_SZ 1
#define REG_DWORD 4

/* ---------------------------------------------------------------- registry file */

typedef struct { char *name; int type; char *data; unsigned len; } Value;
typedef struct { char *path; Value *values; int nvalues; } Key;
typedef struct { Key *keys; int nkeys; } Registry;

static const char *roots[] = { "HKEY_CLASSES_ROOT", "HKEY_CURRENT_USER", "HKEY_LOCAL_MACHINE", "HKEY_USERS" };

static void registry_path(char *out, size_t size)
{
    const char *env = getenv("WIN32_REGISTRY");
    if (env && *env) snprintf(out, size, "%s", env);
    else snprintf(out, size, "%s/.win32-registry.reg", getenv("HOME") ? getenv("HOME") : ".");
}

static Key *find_key(Registry *r, const char *path)
{
    for (int i = 0; i < r->nkeys; i++)
        if (strcasecmp(r->keys[i].path, path) == 0) return &r->keys[i];
    return NULL;
}

static Key *add_key(Registry *r, const char *path)
{
    Key *k = find_key(r, path);
    if (k) return k;
    r->keys = realloc(r->keys, sizeof(Key) * (r->nkeys + 1));
    k = &r->keys[r->nkeys++];
    k->path = strdup(path);
    k->values = NULL;
    k->nvalues = 0;
    return k;
}

static Value *find_value(Key *k, const char *name)
{
    for (int i = 0; i < k->nvalues; i++)
        if (strcasecmp(k->values[i].name, name) == 0) return &k->values[i];
    return NULL;
}

static void set_value(Key *k, const char *name, int type, const char *data, unsigned len)
{
    Value *v = find_value(k, name);
    if (!v) {
        k->values = realloc(k->values, sizeof(Value) * (k->nvalues + 1));
        v = &k->values[k->nvalues++];
        v->name = strdup(name);
    } else {
        free(v->data);
    }
    v->type = type;
    v->data = malloc(len + 1);
    memcpy(v->data, data, len);
    v->data[len] = 0;
    v->len = len;
}

/* Reads a quoted REGEDIT4 string starting after its opening quote; gives the end. */
static char *unquote(char *s, char *out)
{
    while (*s && *s != '"') {
        if (*s == '\\' && s[1]) s++;
        *out++ = *s++;
    }
    *out = 0;
    return *s ? s + 1 : s;
}

static void load(Registry *r)
{
    char file[4096], line[65536], name[65536], data[65536];
    Key *key = NULL;
    r->keys = NULL;
    r->nkeys = 0;
    registry_path(file, sizeof file);
    FILE *f = fopen(file, "r");
    if (!f) return;
    while (fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = 0;
        if (line[0] == '[') {
            char *end = strrchr(line, ']');
            if (end) *end = 0;
            key = add_key(r, line + 1);
        } else if (key && (line[0] == '"' || line[0] == '@')) {
            char *p = line + 1;
            if (line[0] == '"') p = unquote(p, name); else name[0] = 0;
            if (*p++ != '=') continue;
            if (*p == '"') {
                unquote(p + 1, data);
                set_value(key, name, REG_SZ, data, strlen(data));
            } else if (strncasecmp(p, "dword:", 6) == 0) {
                uint32_t d = (uint32_t)strtoul(p + 6, NULL, 16);
                set_value(key, name, REG_DWORD, (char *)&d, 4);
            }
        }
    }
    fclose(f);
}

static void write_quoted(FILE *f, const char *s)
{
    fputc('"', f);
    for (; *s; s++) {
        if (*s == '"' || *s == '\\') fputc('\\', f);
        fputc(*s, f);
    }
    fputc('"', f);
}

static void save(Registry *r)
{
    char file[4096];
    registry_path(file, sizeof file);
    FILE *f = fopen(file, "w");
    if (!f) return;
    fputs("REGEDIT4\n", f);
    for (int i = 0; i < r->nkeys; i++) {
        fprintf(f, "\n[%s]\n", r->keys[i].path);
        for (int j = 0; j < r->keys[i].nvalues; j++) {
            Value *v = &r->keys[i].values[j];
            if (*v->name) write_quoted(f, v->name); else fputc('@', f);
            fputc('=', f);
            if (v->type == REG_DWORD) fprintf(f, "dword:%08x\n", *(uint32_t *)v->data);
            else { write_quoted(f, v->data); fputc('\n', f); }
        }
    }
    fclose(f);
}

static void release(Registry *r)
{
    for (int i = 0; i < r->nkeys; i++) {
        for (int j = 0; j < r->keys[i].nvalues; j++) {
            free(r->keys[i].values[j].name);
            free(r->keys[i].values[j].data);
        }
        free(r->keys[i].values);
        free(r->keys[i].path);
    }
    free(r->keys);
}

/* A key exists when it, or a key below it, is in the file; the roots always exist. */
static int key_exists(Registry *r, const char *path)
{
    size_t n = strlen(path);
    if (!strchr(path, '\\')) return 1;
    for (int i = 0; i < r->nkeys; i++)
        if (strncasecmp(r->keys[i].path, path, n) == 0 && (r->keys[i].path[n] == 0 || r->keys[i].path[n] == '\\'))
            return 1;
    return 0;
}

/* ---------------------------------------------------------------- handles */

#define FIRST_HANDLE 0x1000
#define MAX_HANDLES 1024
static char *handles[MAX_HANDLES];

/* The key path of a root or opened handle, or NULL for a bad one. */
static const char *handle_path(uint32_t h)
{
    if (h >= 0x80000000u && h <= 0x80000003u) return roots[h - 0x80000000u];
    if (h >= FIRST_HANDLE && h < FIRST_HANDLE + MAX_HANDLES) return handles[h - FIRST_HANDLE];
    return NULL;
}

static void join(char *out, size_t size, const char *base, const char *sub)
{
    while (sub && *sub == '\\') sub++;
    if (sub && *sub) snprintf(out, size, "%s\\%s", base, sub);
    else snprintf(out, size, "%s", base);
    size_t n = strlen(out);
    while (n > 0 && out[n - 1] == '\\') out[--n] = 0;
}

static uint32_t new_handle(const char *path)
{
    for (int i = 0; i < MAX_HANDLES; i++)
        if (!handles[i]) { handles[i] = strdup(path); return FIRST_HANDLE + i; }
    return 0;
}

static int open_key(uint32_t hKey, const char *subKey, uint32_t *phkResult, int create)
{
    char path[4096];
    const char *base = handle_path(hKey);
    if (!base) return ERROR_INVALID_HANDLE;
    join(path, sizeof path, base, subKey);
    Registry r;
    load(&r);
    int rc = ERROR_SUCCESS;
    if (create) {
        if (!key_exists(&r, path)) { add_key(&r, path); save(&r); }
    } else if (!key_exists(&r, path)) {
        rc = ERROR_FILE_NOT_FOUND;
    }
    release(&r);
    if (rc == ERROR_SUCCESS) *phkResult = new_handle(path);
    return rc;
}

int RegOpenKeyA(uint32_t hKey, const char *lpSubKey, uint32_t *phkResult)
{
    return open_key(hKey, lpSubKey, phkResult, 0);
}

int RegCreateKeyA(uint32_t hKey, const char *lpSubKey, uint32_t *phkResult)
{
    return open_key(hKey, lpSubKey, phkResult, 1);
}

int RegCloseKey(uint32_t hKey)
{
    if (hKey >= 0x80000000u && hKey <= 0x80000003u) return ERROR_SUCCESS;
    if (!handle_path(hKey)) return ERROR_INVALID_HANDLE;
    free(handles[hKey - FIRST_HANDLE]);
    handles[hKey - FIRST_HANDLE] = NULL;
    return ERROR_SUCCESS;
}

/* One entry point for the add-in's three forms: lpData a string buffer, a DWORD, or NULL. */
int RegQueryValueExA(uint32_t hKey, const char *lpValueName, uint32_t *lpReserved, uint32_t *lpType,
                     unsigned char *lpData, uint32_t *lpcbData)
{
    const char *path = handle_path(hKey);
    if (!path) return ERROR_INVALID_HANDLE;
    Registry r;
    load(&r);
    Key *k = find_key(&r, path);
    Value *v = k ? find_value(k, lpValueName ? lpValueName : "") : NULL;
    int rc = ERROR_FILE_NOT_FOUND;
    if (v) {
        uint32_t size = v->type == REG_SZ ? v->len + 1 : v->len;
        rc = ERROR_SUCCESS;
        if (lpType) *lpType = v->type;
        if (lpData) {
            if (!lpcbData || *lpcbData < size) rc = ERROR_MORE_DATA;
            else memcpy(lpData, v->data, size);
        }
        if (lpcbData) *lpcbData = size;
    }
    release(&r);
    return rc;
}

int RegSetValueExA(uint32_t hKey, const char *lpValueName, uint32_t Reserved, uint32_t dwType,
                   const unsigned char *lpData, uint32_t cbData)
{
    const char *path = handle_path(hKey);
    if (!path) return ERROR_INVALID_HANDLE;
    Registry r;
    load(&r);
    Key *k = add_key(&r, path);
    if (dwType == REG_SZ) set_value(k, lpValueName ? lpValueName : "", REG_SZ, (const char *)lpData, strnlen((const char *)lpData, cbData));
    else set_value(k, lpValueName ? lpValueName : "", dwType, (const char *)lpData, cbData);
    save(&r);
    release(&r);
    return ERROR_SUCCESS;
}

/* ---------------------------------------------------------------- INI files */

static char *trim(char *s)
{
    while (isspace((unsigned char)*s)) s++;
    size_t n = strlen(s);
    while (n > 0 && isspace((unsigned char)s[n - 1])) s[--n] = 0;
    return s;
}

static int profile_string(const char *section, const char *key, const char *def, char *out, uint32_t size, const char *file)
{
    char path[4096], line[8192], current[8192] = "";
    const char *result = def ? def : "";
    char found[8192];
    snprintf(path, sizeof path, "%s", file ? file : "");
    for (char *p = path; *p; p++) if (*p == '\\') *p = '/';
    FILE *f = fopen(path, "r");
    if (f && section && key) {
        while (fgets(line, sizeof line, f)) {
            char *s = trim(line);
            if (*s == '[') {
                char *end = strchr(s, ']');
                if (end) *end = 0;
                snprintf(current, sizeof current, "%s", trim(s + 1));
            } else if (*s != ';' && strcasecmp(current, section) == 0) {
                char *eq = strchr(s, '=');
                if (!eq) continue;
                *eq = 0;
                if (strcasecmp(trim(s), key) != 0) continue;
                char *value = trim(eq + 1);
                size_t n = strlen(value);
                if (n >= 2 && (value[0] == '"' || value[0] == '\'') && value[n - 1] == value[0]) {
                    value[n - 1] = 0;
                    value++;
                }
                snprintf(found, sizeof found, "%s", value);
                result = found;
                break;
            }
        }
    }
    if (f) fclose(f);
    if (!out || size == 0) return 0;
    size_t n = strlen(result);
    if (n > size - 1) n = size - 1;
    memcpy(out, result, n);
    out[n] = 0;
    return (int)n;
}

int GetPrivateProfileStringA(const char *lpAppName, const char *lpKeyName, const char *lpDefault,
                             char *lpReturnedString, uint32_t nSize, const char *lpFileName)
{
    return profile_string(lpAppName, lpKeyName, lpDefault, lpReturnedString, nSize, lpFileName);
}

/* Mono binds the add-in's Declare Auto to the plain name. */
int GetPrivateProfileString(const char *lpAppName, const char *lpKeyName, const char *lpDefault,
                            char *lpReturnedString, uint32_t nSize, const char *lpFileName)
{
    return profile_string(lpAppName, lpKeyName, lpDefault, lpReturnedString, nSize, lpFileName);
}

int GetProfileStringA(const char *lpAppName, const char *lpKeyName, const char *lpDefault,
                      char *lpReturnedString, uint32_t nSize)
{
    char file[4096];
    registry_path(file, sizeof file);
    char *slash = strrchr(file, '/');
    if (slash) strcpy(slash + 1, "win.ini"); else strcpy(file, "win.ini");
    return profile_string(lpAppName, lpKeyName, lpDefault, lpReturnedString, nSize, file);
}

/* ---------------------------------------------------------------- kernel32, user32 */

uint32_t GetTempPathA(uint32_t nBufferLength, char *lpBuffer)
{
    char path[4096];
    const char *tmp = getenv("TMPDIR");
    snprintf(path, sizeof path, "%s", tmp && *tmp ? tmp : "/tmp");
    if (path[strlen(path) - 1] != '/') strcat(path, "/");
    uint32_t n = (uint32_t)strlen(path);
    if (nBufferLength <= n) return n + 1;
    memcpy(lpBuffer, path, n + 1);
    return n;
}

typedef struct {
    uint32_t dwOSVersionInfoSize, dwMajorVersion, dwMinorVersion, dwBuildNumber, dwPlatformId;
    char szCSDVersion[128];
} OSVERSIONINFOA;

int GetVersionExA(OSVERSIONINFOA *info)
{
    info->dwMajorVersion = 10;
    info->dwMinorVersion = 0;
    info->dwBuildNumber = 19045;
    info->dwPlatformId = 2; /* VER_PLATFORM_WIN32_NT */
    if (info->dwOSVersionInfoSize >= sizeof(OSVERSIONINFOA)) memset(info->szCSDVersion, 0, sizeof info->szCSDVersion);
    return 1;
}

uint32_t GetVersion(void)
{
    return 10u | (0u << 8) | (19045u << 16);
}

typedef struct { uint16_t wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds; } SYSTEMTIME;

void GetLocalTime(SYSTEMTIME *st)
{
    struct timeval tv;
    struct tm tm;
    gettimeofday(&tv, NULL);
    localtime_r(&tv.tv_sec, &tm);
    st->wYear = tm.tm_year + 1900;
    st->wMonth = tm.tm_mon + 1;
    st->wDayOfWeek = tm.tm_wday;
    st->wDay = tm.tm_mday;
    st->wHour = tm.tm_hour;
    st->wMinute = tm.tm_min;
    st->wSecond = tm.tm_sec;
    st->wMilliseconds = tv.tv_usec / 1000;
}

#define SPI_GETFOREGROUNDLOCKTIMEOUT 0x2000
#define SPI_SETFOREGROUNDLOCKTIMEOUT 0x2001
static uint32_t foreground_lock_timeout = 200000;

/* pvParam is the value itself for the set, and a pointer to the result for the get. */
int SystemParametersInfoA(uint32_t uiAction, uint32_t uiParam, uintptr_t pvParam, uint32_t fWinIni)
{
    if (uiAction == SPI_SETFOREGROUNDLOCKTIMEOUT) { foreground_lock_timeout = (uint32_t)pvParam; return 1; }
    if (uiAction == SPI_GETFOREGROUNDLOCKTIMEOUT) { *(uint32_t *)pvParam = foreground_lock_timeout; return 1; }
    return 0;
}

int SetWindowPos(uint32_t hWnd, uint32_t hWndInsertAfter, int x, int y, int cx, int cy, uint32_t uFlags)
{
    return 1;
}
