/* Stand-in for the native V5JsyEnvDotNet.dll that part 032 (com.quavanex.v5jsystem.v5jsyenv) calls
 * through DllImport: file services (chmod, free disk space, utime, POSIX cksum checksum), 16-byte
 * unique ids and the library's version. Built as libV5JsyEnvDotNet.so; V5JsyEnv.dll.config maps
 * the DLL name to it under Mono. Strings come in as UTF-16 (CharSet.Unicode). */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <errno.h>
#include <fcntl.h>
#include <unistd.h>
#include <utime.h>
#include <sys/stat.h>
#include <sys/statvfs.h>

#ifndef V5_VERSION
#define V5_VERSION 5
#endif
#ifndef V5_RELEASE
#define V5_RELEASE 0
#endif
#ifndef V5_SERVICEPACK
#define V5_SERVICEPACK 0
#endif
#ifndef V5_HOTFIX
#define V5_HOTFIX 0
#endif

/* UTF-16 path to a malloc'ed UTF-8 string */
static char *utf8(const uint16_t *s)
{
    size_t n = 0, o = 0;
    while (s[n]) n++;
    char *r = malloc(n * 3 + 1);
    for (size_t i = 0; i < n; i++) {
        uint32_t c = s[i];
        if (c >= 0xD800 && c < 0xDC00 && i + 1 < n && s[i + 1] >= 0xDC00 && s[i + 1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (s[++i] - 0xDC00);
        if (c < 0x80) r[o++] = (char)c;
        else if (c < 0x800) { r[o++] = 0xC0 | c >> 6; r[o++] = 0x80 | (c & 0x3F); }
        else if (c < 0x10000) { r[o++] = 0xE0 | c >> 12; r[o++] = 0x80 | (c >> 6 & 0x3F); r[o++] = 0x80 | (c & 0x3F); }
        else { r[o++] = 0xF0 | c >> 18; r[o++] = 0x80 | (c >> 12 & 0x3F); r[o++] = 0x80 | (c >> 6 & 0x3F); r[o++] = 0x80 | (c & 0x3F); }
    }
    r[o] = 0;
    return r;
}

/* 0, or the errno of the failure */
int nativeChmod(const uint16_t *path, int rights)
{
    char *p = utf8(path);
    int rc = chmod(p, (mode_t)rights) == 0 ? 0 : errno;
    free(p);
    return rc;
}

/* bytes available to the user on the file system of the directory, -1 when it cannot be read */
int64_t nativeGetFreeDiskSpace(const uint16_t *dir)
{
    struct statvfs st;
    char *p = utf8(dir);
    int rc = statvfs(p, &st);
    free(p);
    return rc == 0 ? (int64_t)st.f_bavail * (int64_t)st.f_frsize : -1;
}

/* sets access and modification times (seconds since 1970); 0, or the errno of the failure */
int nativeUtime(const uint16_t *path, int64_t atime, int64_t mtime)
{
    struct utimbuf t = { (time_t)atime, (time_t)mtime };
    char *p = utf8(path);
    int rc = utime(p, &t) == 0 ? 0 : errno;
    free(p);
    return rc;
}

/* the POSIX cksum CRC of the file (as the cksum command prints it), 0 when it cannot be read */
int nativeGetCKSum(const uint16_t *path)
{
    static uint32_t table[256];
    if (!table[1])
        for (uint32_t i = 0; i < 256; i++) {
            uint32_t c = i << 24;
            for (int k = 0; k < 8; k++) c = c & 0x80000000u ? (c << 1) ^ 0x04C11DB7u : c << 1;
            table[i] = c;
        }
    char *p = utf8(path);
    FILE *f = fopen(p, "rb");
    free(p);
    if (!f) return 0;
    uint32_t crc = 0;
    uint64_t len = 0;
    unsigned char buf[65536];
    size_t n;
    while ((n = fread(buf, 1, sizeof buf, f)) > 0) {
        for (size_t i = 0; i < n; i++) crc = (crc << 8) ^ table[(crc >> 24) ^ buf[i]];
        len += n;
    }
    fclose(f);
    for (; len; len >>= 8) crc = (crc << 8) ^ table[(crc >> 24) ^ (len & 0xFF)];
    return (int)~crc;
}

/* a random (version 4) UUID into 16 bytes; 0, or -1 when no random bytes could be read */
int getuuid(unsigned char *bits)
{
    int fd = open("/dev/urandom", O_RDONLY);
    if (fd < 0) return -1;
    ssize_t n = read(fd, bits, 16);
    close(fd);
    if (n != 16) return -1;
    bits[6] = (bits[6] & 0x0F) | 0x40;
    bits[8] = (bits[8] & 0x3F) | 0x80;
    return 0;
}

int getNativeVersion(void) { return V5_VERSION; }
int getNativeRelease(void) { return V5_RELEASE; }
int getNativeServicePack(void) { return V5_SERVICEPACK; }
int getNativeHotFix(void) { return V5_HOTFIX; }

/* when this library was built, as "MM-DD-YYYY.hh.mm" (malloc'ed: the caller's marshaller frees it) */
char *getNativeBuildDate(void)
{
    static const char months[] = "JanFebMarAprMayJunJulAugSepOctNovDec";
    const char *d = __DATE__, *t = __TIME__; /* "Mmm dd yyyy", "hh:mm:ss" */
    char m[4] = { d[0], d[1], d[2], 0 };
    int month = (int)(strstr(months, m) - months) / 3 + 1;
    char *r = malloc(17);
    snprintf(r, 17, "%02d-%02d-%.4s.%.2s.%.2s", month, atoi(d + 4), d + 7, t, t + 3);
    return r;
}
