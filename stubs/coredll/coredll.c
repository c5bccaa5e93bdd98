/* Stand-in for the device's coredll.dll registry calls: not the device's library, but the six calls
 * that RegistryStudio.RegistryAccess declares, built as libCoredll.so for Mono. The registry lives in
 * one plain-text file, named by the environment variable COREDLL_REGISTRY (default: registry.txt in
 * the current folder); it is read on every call and written after every change, so a person can edit
 * it while the program runs. Its form:
 *   [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows CE Services\Partners\P1]
 *   PId=dword:305419896
 *   PName=sz:MYDESKTOP
 *   PDesc=binary:My desktop
 * A key exists when its line, or that of a key below it, is there. Text comes and goes as UTF-8, as
 * Mono passes a Declare's String; sizes are the device's: UTF-16 bytes with the terminator. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define ERROR_SUCCESS 0
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_INVALID_HANDLE 6
#define ERROR_OUTOFMEMORY 14
#define ERROR_MORE_DATA 234
#define REG_DWORD 4
#define MAX_HANDLES 256

typedef struct { char *name; int type; char *data; } Value; /* a DWORD's data is its decimal text */
typedef struct { char *path; Value *values; int count; } Key;

static Key *keys;
static int nkeys;
static char *handles[MAX_HANDLES]; /* the path of open key handle i + 1 */
static const struct { int type; const char *name; } types[] = { { 1, "sz" }, { 3, "binary" }, { 4, "dword" } };

static const char *file_name(void)
{
    const char *name = getenv("COREDLL_REGISTRY");
    return name && *name ? name : "registry.txt";
}

static Key *find_key(const char *path)
{
    for (int i = 0; i < nkeys; i++)
        if (strcasecmp(keys[i].path, path) == 0) return &keys[i];
    return NULL;
}

/* Whether path is the key itself or a key below it. */
static int is_within(const char *path, const char *key)
{
    size_t n = strlen(key);
    return strncasecmp(path, key, n) == 0 && (path[n] == 0 || path[n] == '\\');
}

static int key_exists(const char *path)
{
    for (int i = 0; i < nkeys; i++)
        if (is_within(keys[i].path, path)) return 1;
    return 0;
}

static Key *add_key(const char *path)
{
    keys = realloc(keys, (nkeys + 1) * sizeof(Key));
    keys[nkeys] = (Key){ strdup(path), NULL, 0 };
    return &keys[nkeys++];
}

static void free_key(Key *key)
{
    for (int i = 0; i < key->count; i++) {
        free(key->values[i].name);
        free(key->values[i].data);
    }
    free(key->values);
    free(key->path);
}

static void set_value(Key *key, const char *name, int type, const char *data)
{
    Value *value = NULL;
    for (int i = 0; i < key->count && !value; i++)
        if (strcasecmp(key->values[i].name, name) == 0) value = &key->values[i];
    if (value) {
        free(value->data);
    } else {
        key->values = realloc(key->values, (key->count + 1) * sizeof(Value));
        value = &key->values[key->count++];
        value->name = strdup(name);
    }
    value->type = type;
    value->data = strdup(data);
}

static void load(void)
{
    for (int i = 0; i < nkeys; i++) free_key(&keys[i]);
    nkeys = 0;
    FILE *file = fopen(file_name(), "r");
    if (!file) return;
    char *line = NULL;
    size_t size = 0;
    while (getline(&line, &size, file) >= 0) {
        line[strcspn(line, "\r\n")] = 0;
        char *end = strrchr(line, ']'), *equals = strchr(line, '='), *colon = equals ? strchr(equals, ':') : NULL;
        if (line[0] == '[' && end) {
            *end = 0;
            if (!find_key(line + 1)) add_key(line + 1);
        } else if (nkeys && colon) {
            *equals = *colon = 0;
            for (size_t i = 0; i < sizeof types / sizeof types[0]; i++)
                if (strcasecmp(equals + 1, types[i].name) == 0) set_value(&keys[nkeys - 1], line, types[i].type, colon + 1);
        }
    }
    free(line);
    fclose(file);
}

static void save(void)
{
    FILE *file = fopen(file_name(), "w");
    if (!file) return;
    for (int i = 0; i < nkeys; i++) {
        fprintf(file, "[%s]\n", keys[i].path);
        for (int j = 0; j < keys[i].count; j++)
            for (size_t t = 0; t < sizeof types / sizeof types[0]; t++)
                if (keys[i].values[j].type == types[t].type)
                    fprintf(file, "%s=%s:%s\n", keys[i].values[j].name, types[t].name, keys[i].values[j].data);
    }
    fclose(file);
}

/* The path of an open or root key handle joined with a sub key; NULL for a bad handle. */
static char *key_path(int hkey, const char *subKey)
{
    const char *path = hkey == (int)0x80000002 ? "HKEY_LOCAL_MACHINE"
                     : hkey == (int)0x80000001 ? "HKEY_CURRENT_USER"
                     : hkey > 0 && hkey <= MAX_HANDLES ? handles[hkey - 1] : NULL;
    if (!path) return NULL;
    char *full = malloc(strlen(path) + (subKey ? strlen(subKey) : 0) + 2);
    sprintf(full, subKey && *subKey ? "%s\\%s" : "%s", path, subKey);
    return full;
}

static int open_handle(char *path, int *phkResult)
{
    for (int i = 0; i < MAX_HANDLES; i++)
        if (!handles[i]) {
            handles[i] = path;
            *phkResult = i + 1;
            return ERROR_SUCCESS;
        }
    free(path);
    return ERROR_OUTOFMEMORY;
}

int RegCreateKeyExW(int hkey, const char *lpSubKey, int Reserved, const char *lpClass, int dwOptions,
                    int samDesired, int lpSecurityAttributes, int *phkResult, int *lpdwDisposition)
{
    char *path = key_path(hkey, lpSubKey);
    if (!path) return ERROR_INVALID_HANDLE;
    load();
    int created = !key_exists(path);
    if (created) {
        add_key(path);
        save();
    }
    if (lpdwDisposition) *lpdwDisposition = created ? 1 : 2; /* REG_CREATED_NEW_KEY, REG_OPENED_EXISTING_KEY */
    return open_handle(path, phkResult);
}

int RegOpenKeyExW(int hkey, const char *lpSubKey, int ulOptions, int samDesired, int *phkResult)
{
    char *path = key_path(hkey, lpSubKey);
    if (!path) return ERROR_INVALID_HANDLE;
    load();
    if (!key_exists(path)) {
        free(path);
        return ERROR_FILE_NOT_FOUND;
    }
    return open_handle(path, phkResult);
}

int RegCloseKey(int hkey)
{
    if (hkey == (int)0x80000002 || hkey == (int)0x80000001) return ERROR_SUCCESS;
    if (hkey <= 0 || hkey > MAX_HANDLES || !handles[hkey - 1]) return ERROR_INVALID_HANDLE;
    free(handles[hkey - 1]);
    handles[hkey - 1] = NULL;
    return ERROR_SUCCESS;
}

/* Deletes the key with all that lies below it. */
int RegDeleteKeyW(int hkey, const char *lpSubKey)
{
    char *path = key_path(hkey, lpSubKey);
    if (!path) return ERROR_INVALID_HANDLE;
    load();
    int found = key_exists(path), kept = 0;
    for (int i = 0; i < nkeys; i++) {
        if (is_within(keys[i].path, path))
            free_key(&keys[i]);
        else
            keys[kept++] = keys[i];
    }
    nkeys = kept;
    free(path);
    if (!found) return ERROR_FILE_NOT_FOUND;
    save();
    return ERROR_SUCCESS;
}

int RegQueryValueExW(int hkey, const char *lpValueName, int lpReserved, int *lpType, void *lpData, int *lpcbData)
{
    char *path = key_path(hkey, NULL);
    if (!path) return ERROR_INVALID_HANDLE;
    load();
    Key *key = find_key(path);
    free(path);
    for (int i = 0; key && i < key->count; i++) {
        Value *value = &key->values[i];
        if (strcasecmp(value->name, lpValueName ? lpValueName : "") != 0) continue;
        int needed = 4;
        if (value->type != REG_DWORD) { /* UTF-16 units of the UTF-8 text, and the terminator */
            needed = 2;
            for (const unsigned char *c = (const unsigned char *)value->data; *c; c++)
                needed += ((*c & 0xC0) != 0x80 ? 2 : 0) + (*c >= 0xF0 ? 2 : 0);
        }
        if (lpType) *lpType = value->type;
        int room = lpcbData ? *lpcbData : 0;
        if (lpcbData) *lpcbData = needed;
        if (!lpData) return ERROR_SUCCESS;
        if (room < needed) return ERROR_MORE_DATA;
        if (value->type == REG_DWORD) {
            unsigned int number = (unsigned int)strtoul(value->data, NULL, 0);
            memcpy(lpData, &number, 4);
        } else {
            size_t length = strlen(value->data) + 1;
            memcpy(lpData, value->data, length < (size_t)room ? length : (size_t)room);
        }
        return ERROR_SUCCESS;
    }
    return ERROR_FILE_NOT_FOUND;
}

int RegSetValueExW(int hkey, const char *lpValueName, int Reserved, int dwType, const void *lpData, int cbData)
{
    char *path = key_path(hkey, NULL), number[16];
    if (!path) return ERROR_INVALID_HANDLE;
    load();
    Key *key = find_key(path);
    if (!key) key = add_key(path);
    free(path);
    if (dwType == REG_DWORD) sprintf(number, "%u", *(const unsigned int *)lpData);
    set_value(key, lpValueName ? lpValueName : "", dwType, dwType == REG_DWORD ? number : (const char *)lpData);
    save();
    return ERROR_SUCCESS;
}
