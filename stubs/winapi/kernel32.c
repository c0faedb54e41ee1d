/* Stands in for the kernel32.dll functions that 040_SelvetoALB declares and calls:
 * GetPrivateProfileStringA / WritePrivateProfileStringA (DSupport/CMPASupport.vb) on real INI
 * files, GetTempPathA and Sleep (modS_HelperFunctions.vb), QueryPerformanceCounter /
 * QueryPerformanceFrequency (C_Timer.vb) over the monotonic clock. INI file paths may be written
 * with backslashes, as the code builds them; sections and keys compare case-insensitively. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <stdint.h>
#include <time.h>

typedef struct { char **line; int n; } inifile;

/* Mono passes "ANSI" text as UTF-8, and VB cuts the returned buffer at the count these functions
 * return: the count is given in characters, as a single-byte code page would have them */
static int utf8_chars(const char *s, int n)
{
    int c = 0;
    for (int i = 0; i < n; i++) c += ((unsigned char)s[i] & 0xC0) != 0x80;
    return c;
}

static void unix_path(const char *in, char *out, size_t size)
{
    snprintf(out, size, "%s", in);
    for (char *p = out; *p; p++) if (*p == '\\') *p = '/';
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

static void ini_read(const char *file, inifile *ini)
{
    char path[4096], buf[65536];
    FILE *f;
    ini->line = NULL; ini->n = 0;
    unix_path(file, path, sizeof path);
    if (!(f = fopen(path, "r"))) return;
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        ini->line = realloc(ini->line, (ini->n + 1) * sizeof(char *));
        ini->line[ini->n++] = strdup(buf);
    }
    fclose(f);
}

static void ini_free(inifile *ini)
{
    for (int i = 0; i < ini->n; i++) free(ini->line[i]);
    free(ini->line);
}

/* section name of a "[name]" line into out, or 0 */
static int section_of(const char *line, char *out, size_t size)
{
    char tmp[4096], *s, *e;
    snprintf(tmp, sizeof tmp, "%s", line);
    s = trim(tmp);
    if (*s != '[' || !(e = strchr(s, ']'))) return 0;
    *e = 0;
    snprintf(out, size, "%s", trim(s + 1));
    return 1;
}

/* key and value of a "key=value" line, or 0 */
static int entry_of(const char *line, char *key, char *val, size_t size)
{
    char tmp[65536], *s, *eq;
    snprintf(tmp, sizeof tmp, "%s", line);
    s = trim(tmp);
    if (*s == ';' || *s == '[' || !(eq = strchr(s, '='))) return 0;
    *eq = 0;
    snprintf(key, size, "%s", trim(s));
    snprintf(val, size, "%s", trim(eq + 1));
    return 1;
}

/* appends a name to a double-null list; returns 0 when it no longer fits */
static int list_add(char *buf, int size, int *pos, const char *name)
{
    int len = strlen(name);
    if (*pos + len + 2 > size) {
        /* the last name is cut and the list ends in two nulls at the end of the buffer */
        if (size - 2 > *pos) memcpy(buf + *pos, name, size - 2 - *pos);
        buf[size - 2] = buf[size - 1] = 0;
        return 0;
    }
    memcpy(buf + *pos, name, len + 1);
    *pos += len + 1;
    buf[*pos] = 0;
    return 1;
}

int GetPrivateProfileStringA(const char *lpAppName, const char *lpKeyName, const char *lpDefault,
                             char *lpReturnedString, int nSize, const char *lpFileName)
{
    inifile ini;
    char sec[4096], key[65536], val[65536], def[65536];
    int in = 0, pos = 0, found = 0, full = 0;
    if (!lpReturnedString || nSize <= 0) return 0;
    if (nSize == 1) { *lpReturnedString = 0; return 0; }
    ini_read(lpFileName ? lpFileName : "", &ini);
    lpReturnedString[0] = lpReturnedString[1] = 0;
    for (int i = 0; i < ini.n && !full && !found; i++) {
        if (section_of(ini.line[i], sec, sizeof sec)) {
            in = lpAppName && !strcasecmp(sec, lpAppName);
            if (!lpAppName) full = !list_add(lpReturnedString, nSize, &pos, sec);
        } else if (in && entry_of(ini.line[i], key, val, sizeof key)) {
            if (!lpKeyName) full = !list_add(lpReturnedString, nSize, &pos, key);
            else if (!strcasecmp(key, lpKeyName)) found = 1;
        }
    }
    ini_free(&ini);
    if (!lpAppName || !lpKeyName)
        return utf8_chars(lpReturnedString, full ? nSize - 2 : pos);
    if (found) {
        /* a value in matching quotes is returned without them */
        size_t l = strlen(val);
        if (l >= 2 && (val[0] == '"' || val[0] == '\'') && val[l - 1] == val[0]) { val[l - 1] = 0; memmove(val, val + 1, l - 1); }
    } else {
        snprintf(def, sizeof def, "%s", lpDefault ? lpDefault : "");
        for (char *e = def + strlen(def); e > def && e[-1] == ' '; ) *--e = 0;
        strcpy(val, def);
    }
    snprintf(lpReturnedString, nSize, "%s", val);
    return utf8_chars(lpReturnedString, strlen(lpReturnedString));
}

int WritePrivateProfileStringA(const char *lpAppName, const char *lpKeyName, const char *lpString, const char *lpFileName)
{
    inifile ini;
    char path[4096], sec[4096], key[65536], val[65536], *newline = NULL;
    int in = 0, start = -1, end = -1, hit = -1, ok;
    FILE *f;
    if (!lpAppName || !lpFileName) return 0;
    ini_read(lpFileName, &ini);
    for (int i = 0; i < ini.n; i++) {
        if (section_of(ini.line[i], sec, sizeof sec)) {
            if (in) { end = i; in = 0; }
            if (start < 0 && !strcasecmp(sec, lpAppName)) { start = i; in = 1; }
        } else if (in && hit < 0 && lpKeyName && entry_of(ini.line[i], key, val, sizeof key) && !strcasecmp(key, lpKeyName)) {
            hit = i;
        }
    }
    if (start >= 0 && end < 0) end = ini.n;
    if (lpKeyName && lpString) {
        newline = malloc(strlen(lpKeyName) + strlen(lpString) + 2);
        sprintf(newline, "%s=%s", lpKeyName, lpString);
    }
    unix_path(lpFileName, path, sizeof path);
    if (!(f = fopen(path, "w"))) { ini_free(&ini); free(newline); return 0; }
    for (int i = 0; i < ini.n; i++) {
        if (!lpKeyName && start >= 0 && i >= start && i < end) continue;   /* whole section removed */
        if (i == hit) { if (newline) fprintf(f, "%s\r\n", newline); continue; } /* key replaced or removed */
        fprintf(f, "%s\r\n", ini.line[i]);
        if (newline && hit < 0 && start >= 0 && i == end - 1) {
            /* a new key goes after the last entry of its section */
            fprintf(f, "%s\r\n", newline);
        }
    }
    if (newline && start < 0)
        fprintf(f, "[%s]\r\n%s\r\n", lpAppName, newline);
    ok = fclose(f) == 0;
    ini_free(&ini);
    free(newline);
    return ok;
}

int GetTempPathA(int nBufferLength, char *lpBuffer)
{
    const char *t = getenv("TMPDIR");
    char dir[4096];
    int len;
    snprintf(dir, sizeof dir, "%s", t && *t ? t : "/tmp");
    len = strlen(dir);
    if (dir[len - 1] != '/') { dir[len++] = '/'; dir[len] = 0; }
    if (len + 1 > nBufferLength) return len + 1;
    memcpy(lpBuffer, dir, len + 1);
    return utf8_chars(dir, len);
}

void Sleep(int dwMilliseconds)
{
    struct timespec ts = { dwMilliseconds / 1000, (long)(dwMilliseconds % 1000) * 1000000L };
    while (nanosleep(&ts, &ts)) ;
}

int QueryPerformanceCounter(int64_t *lpPerformanceCount)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    *lpPerformanceCount = (int64_t)ts.tv_sec * 1000000000 + ts.tv_nsec;
    return 1;
}

int QueryPerformanceFrequency(int64_t *lpFrequency)
{
    *lpFrequency = 1000000000;
    return 1;
}
