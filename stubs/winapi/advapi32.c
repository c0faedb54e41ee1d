/* Stands in for the registry functions of advapi32.dll (RegOpenKeyExA, RegCreateKeyExA,
 * RegQueryValueExA, RegSetValueExA, RegFlushKey, RegCloseKey) that 040_SelvetoALB declares in
 * modS_Registry.vb. Keys and values live in one text file under the user's home
 * ($HOME/.winapi-registry), read at the first call and rewritten after every change, so values
 * written in one run are read in the next. Lines: "K<tab>root<tab>path" for a key,
 * "V<tab>root<tab>path<tab>name<tab>type<tab>data" for a value; fields are %-escaped. Names
 * compare case-insensitively, as in the Windows registry. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define ERROR_SUCCESS 0
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_INVALID_HANDLE 6
#define ERROR_MORE_DATA 234
#define REG_CREATED_NEW_KEY 1
#define REG_OPENED_EXISTING_KEY 2

typedef struct { int root; char *path; char *name; int type; unsigned char *data; int len; } regval;
typedef struct { int root; char *path; } regkey;

static regkey *keys; static int nkeys;
static regval *vals; static int nvals;
static regkey handles[4096];
static int loaded;

static char *store_path(void)
{
    static char p[4096];
    const char *h = getenv("HOME");
    snprintf(p, sizeof p, "%s/.winapi-registry", h ? h : ".");
    return p;
}

static void put_escaped(FILE *f, const unsigned char *s, int n)
{
    for (int i = 0; i < n; i++)
        if (s[i] < 0x20 || s[i] == '%' || s[i] == 0x7f) fprintf(f, "%%%02X", s[i]); else fputc(s[i], f);
}

/* decodes in place, returns the byte count */
static int unescape(char *s)
{
    int o = 0;
    for (int i = 0; s[i]; i++) {
        if (s[i] == '%' && s[i + 1] && s[i + 2]) { char h[3] = { s[i + 1], s[i + 2], 0 }; s[o++] = (char)strtol(h, NULL, 16); i += 2; }
        else s[o++] = s[i];
    }
    s[o] = 0;
    return o;
}

static int utf8_chars(const unsigned char *s, int n)
{
    int c = 0;
    for (int i = 0; i < n; i++) c += (s[i] & 0xC0) != 0x80;
    return c;
}

static regkey *find_key(int root, const char *path)
{
    for (int i = 0; i < nkeys; i++)
        if (keys[i].root == root && !strcasecmp(keys[i].path, path)) return &keys[i];
    return NULL;
}

static regval *find_val(int root, const char *path, const char *name)
{
    for (int i = 0; i < nvals; i++)
        if (vals[i].root == root && !strcasecmp(vals[i].path, path) && !strcasecmp(vals[i].name, name)) return &vals[i];
    return NULL;
}

static void add_key(int root, const char *path)
{
    if (find_key(root, path)) return;
    keys = realloc(keys, (nkeys + 1) * sizeof *keys);
    keys[nkeys].root = root; keys[nkeys].path = strdup(path); nkeys++;
}

static void load(void)
{
    char line[65536];
    FILE *f;
    if (loaded) return;
    loaded = 1;
    if (!(f = fopen(store_path(), "r"))) return;
    while (fgets(line, sizeof line, f)) {
        char *fld[6]; int n = 0;
        line[strcspn(line, "\n")] = 0;
        for (char *p = line; n < 6; n++) { fld[n] = p; if (!(p = strchr(p, '\t'))) { n++; break; } *p++ = 0; }
        if (n == 3 && !strcmp(fld[0], "K")) {
            unescape(fld[2]);
            add_key((int)strtoul(fld[1], NULL, 16), fld[2]);
        } else if (n == 6 && !strcmp(fld[0], "V")) {
            regval v;
            unescape(fld[2]); unescape(fld[3]);
            v.root = (int)strtoul(fld[1], NULL, 16); v.path = strdup(fld[2]); v.name = strdup(fld[3]);
            v.type = atoi(fld[4]); v.len = unescape(fld[5]);
            v.data = malloc(v.len + 1); memcpy(v.data, fld[5], v.len);
            vals = realloc(vals, (nvals + 1) * sizeof *vals); vals[nvals++] = v;
        }
    }
    fclose(f);
}

static int save(void)
{
    char tmp[4200];
    FILE *f;
    snprintf(tmp, sizeof tmp, "%s.tmp", store_path());
    if (!(f = fopen(tmp, "w"))) return 1;
    for (int i = 0; i < nkeys; i++) {
        fprintf(f, "K\t%08X\t", (unsigned)keys[i].root);
        put_escaped(f, (unsigned char *)keys[i].path, strlen(keys[i].path)); fputc('\n', f);
    }
    for (int i = 0; i < nvals; i++) {
        fprintf(f, "V\t%08X\t", (unsigned)vals[i].root);
        put_escaped(f, (unsigned char *)vals[i].path, strlen(vals[i].path)); fputc('\t', f);
        put_escaped(f, (unsigned char *)vals[i].name, strlen(vals[i].name));
        fprintf(f, "\t%d\t", vals[i].type);
        put_escaped(f, vals[i].data, vals[i].len); fputc('\n', f);
    }
    if (fclose(f)) return 1;
    return rename(tmp, store_path()) ? 1 : 0;
}

/* root and full path of hKey\sub; predefined keys are 0x80000000..0x80000006 */
static int resolve(int hKey, const char *sub, int *root, char *path, size_t size)
{
    const char *base;
    if ((unsigned)hKey >= 0x80000000u && (unsigned)hKey <= 0x80000006u) { *root = hKey; base = ""; }
    else if (hKey >= 0x100 && hKey < 0x100 + 4096 && handles[hKey - 0x100].path) { *root = handles[hKey - 0x100].root; base = handles[hKey - 0x100].path; }
    else return ERROR_INVALID_HANDLE;
    if (!sub) sub = "";
    snprintf(path, size, "%s%s%s", base, *base && *sub ? "\\" : "", sub);
    return ERROR_SUCCESS;
}

static int new_handle(int root, const char *path, int *phkResult)
{
    for (int i = 0; i < 4096; i++)
        if (!handles[i].path) { handles[i].root = root; handles[i].path = strdup(path); *phkResult = 0x100 + i; return ERROR_SUCCESS; }
    return 1450; /* ERROR_NO_SYSTEM_RESOURCES */
}

int RegOpenKeyExA(int hKey, const char *lpSubKey, int ulOptions, int samDesired, int *phkResult)
{
    char path[4096]; int root, r;
    load();
    if ((r = resolve(hKey, lpSubKey, &root, path, sizeof path))) return r;
    if (*path && !find_key(root, path)) return ERROR_FILE_NOT_FOUND;
    return new_handle(root, path, phkResult);
}

int RegCreateKeyExA(int hKey, const char *lpSubKey, int Reserved, const char *lpClass, int dwOptions,
                    int samDesired, int lpSecurityAttributes, int *phkResult, int *lpdwDisposition)
{
    char path[4096]; int root, r;
    load();
    if ((r = resolve(hKey, lpSubKey, &root, path, sizeof path))) return r;
    if (lpdwDisposition) *lpdwDisposition = (!*path || find_key(root, path)) ? REG_OPENED_EXISTING_KEY : REG_CREATED_NEW_KEY;
    if (*path && !find_key(root, path)) {
        /* the missing keys on the way are created too */
        for (char *p = path; (p = strchr(p, '\\')); p++) { *p = 0; add_key(root, path); *p = '\\'; }
        add_key(root, path);
        if (save()) return 5; /* ERROR_ACCESS_DENIED */
    }
    return new_handle(root, path, phkResult);
}

int RegQueryValueExA(int hKey, const char *lpValueName, int *lpReserved, int *lpType, unsigned char *lpData, int *lpcbData)
{
    char path[4096]; int root, r;
    regval *v;
    load();
    if ((r = resolve(hKey, NULL, &root, path, sizeof path))) return r;
    if (!(v = find_val(root, path, lpValueName ? lpValueName : ""))) return ERROR_FILE_NOT_FOUND;
    if (lpType) *lpType = v->type;
    if (lpData) {
        if (!lpcbData) return 998; /* ERROR_NOACCESS */
        if (*lpcbData < v->len) { *lpcbData = v->len; return ERROR_MORE_DATA; }
        memcpy(lpData, v->data, v->len);
        /* Mono passes "ANSI" text as UTF-8 and VB cuts the returned buffer at this count, which
         * for text data is given in characters, as a single-byte code page would have them */
        *lpcbData = v->type == 1 || v->type == 2 ? utf8_chars(v->data, v->len) : v->len;
        return ERROR_SUCCESS;
    }
    if (lpcbData) *lpcbData = v->len;
    return ERROR_SUCCESS;
}

int RegSetValueExA(int hKey, const char *lpValueName, int Reserved, int dwType, const unsigned char *lpData, int cbData)
{
    char path[4096]; int root, r;
    regval *v;
    load();
    if ((r = resolve(hKey, NULL, &root, path, sizeof path))) return r;
    if (!lpValueName) lpValueName = "";
    /* Mono passes "ANSI" strings as UTF-8, so cbData (the caller's count of characters, with the
     * terminating null) is short by one byte per non-ASCII character: strings are taken whole. */
    if ((dwType == 1 || dwType == 2) && lpData) cbData = strlen((const char *)lpData) + 1;
    if (cbData < 0 || (cbData && !lpData)) return 87; /* ERROR_INVALID_PARAMETER */
    if (!(v = find_val(root, path, lpValueName))) {
        vals = realloc(vals, (nvals + 1) * sizeof *vals);
        v = &vals[nvals++];
        v->root = root; v->path = strdup(path); v->name = strdup(lpValueName); v->data = NULL;
    }
    v->type = dwType;
    v->data = realloc(v->data, cbData + 1);
    if (cbData) memcpy(v->data, lpData, cbData);
    v->len = cbData;
    return save() ? 5 : ERROR_SUCCESS;
}

int RegFlushKey(int hKey)
{
    char path[4096]; int root, r;
    load();
    if ((r = resolve(hKey, NULL, &root, path, sizeof path))) return r;
    return save() ? 5 : ERROR_SUCCESS;
}

int RegCloseKey(int hKey)
{
    if (hKey < 0x100 || hKey >= 0x100 + 4096 || !handles[hKey - 0x100].path) return ERROR_INVALID_HANDLE;
    free(handles[hKey - 0x100].path);
    handles[hKey - 0x100].path = NULL;
    return ERROR_SUCCESS;
}
