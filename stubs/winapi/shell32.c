/* Stands in for the shell32.dll functions that 040_SelvetoALB declares and calls (ShellExecuteA,
 * FindExecutableA in modS_HelperFunctions.vb). A program file is started with the parameters; a
 * document or URL is opened with xdg-open, the program that the freedesktop association of this
 * machine names (found with xdg-mime for FindExecutable). Without an association, or without
 * xdg-utils, the documented failure codes come back: 2 file not found, 31 no association.
 * Success returns a value greater than 32. Paths may be written with backslashes. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <errno.h>
#include <fcntl.h>
#include <unistd.h>
#include <sys/stat.h>
#include <sys/wait.h>

#define SE_ERR_FNF 2
#define SE_ERR_NOASSOC 31
#define SE_OK 42

static void unix_path(const char *file, const char *dir, char *out, size_t size)
{
    if (file[0] != '/' && !strstr(file, "://") && dir && *dir) snprintf(out, size, "%s/%s", dir, file);
    else snprintf(out, size, "%s", file);
    for (char *p = out; *p; p++) if (*p == '\\') *p = '/';
}

static int which(const char *name, char *out, size_t size)
{
    char path[8192], *dir, *save;
    if (strchr(name, '/')) { snprintf(out, size, "%s", name); return access(out, X_OK) == 0; }
    snprintf(path, sizeof path, "%s", getenv("PATH") ? getenv("PATH") : "/usr/bin:/bin");
    for (dir = strtok_r(path, ":", &save); dir; dir = strtok_r(NULL, ":", &save)) {
        snprintf(out, size, "%s/%s", dir, name);
        if (access(out, X_OK) == 0) return 1;
    }
    return 0;
}

static int is_program(const char *path)
{
    struct stat st;
    return stat(path, &st) == 0 && S_ISREG(st.st_mode) && access(path, X_OK) == 0;
}

/* starts argv detached in dir; 0 when the program was started, else errno of the exec */
static int spawn(char *const argv[], const char *dir)
{
    int fd[2], err = 0, status;
    pid_t pid;
    if (pipe2(fd, O_CLOEXEC)) return errno;
    if ((pid = fork()) < 0) { close(fd[0]); close(fd[1]); return errno; }
    if (pid == 0) {
        if (fork() == 0) {
            setsid();
            if (dir && *dir && chdir(dir)) { err = errno; write(fd[1], &err, sizeof err); _exit(127); }
            execvp(argv[0], argv);
            err = errno; write(fd[1], &err, sizeof err);
            _exit(127);
        }
        _exit(0);
    }
    close(fd[1]);
    waitpid(pid, &status, 0);
    if (read(fd[0], &err, sizeof err) != sizeof err) err = 0;
    close(fd[0]);
    return err;
}

/* runs argv and returns its first output line in out */
static int capture(char *const argv[], char *out, size_t size)
{
    int fd[2], status;
    ssize_t n, got = 0;
    pid_t pid;
    *out = 0;
    if (pipe(fd)) return 0;
    if ((pid = fork()) == 0) {
        int null = open("/dev/null", O_WRONLY);
        dup2(fd[1], 1); dup2(null, 2); close(fd[0]);
        execvp(argv[0], argv);
        _exit(127);
    }
    close(fd[1]);
    while (pid > 0 && (n = read(fd[0], out + got, size - 1 - got)) > 0) got += n;
    close(fd[0]);
    out[got] = 0;
    out[strcspn(out, "\r\n")] = 0;
    if (pid > 0) waitpid(pid, &status, 0);
    return pid > 0 && WIFEXITED(status) && WEXITSTATUS(status) == 0 && *out;
}

int ShellExecuteA(int hwnd, const char *lpOperation, const char *lpFile, const char *lpParameters,
                  const char *lpDirectory, int nShowCmd)
{
    char path[4096], dir[4096], opener[4096];
    int err;
    if (!lpFile || !*lpFile) return SE_ERR_FNF;
    if (lpOperation && *lpOperation && strcasecmp(lpOperation, "open")) return SE_ERR_NOASSOC;
    unix_path(lpDirectory ? lpDirectory : "", NULL, dir, sizeof dir);
    unix_path(lpFile, dir, path, sizeof path);
    if (!strstr(path, "://") && access(path, F_OK)) return SE_ERR_FNF;
    if (is_program(path)) {
        char *argv[] = { "/bin/sh", "-c", "exec \"$0\" $1", path, (char *)(lpParameters ? lpParameters : ""), NULL };
        err = spawn(argv, dir);
    } else {
        char *argv[] = { opener, path, NULL };
        if (!which("xdg-open", opener, sizeof opener)) return SE_ERR_NOASSOC;
        err = spawn(argv, dir);
    }
    if (err == ENOENT) return SE_ERR_FNF;
    if (err == EACCES) return 5; /* SE_ERR_ACCESSDENIED */
    return err ? SE_ERR_NOASSOC : SE_OK;
}

int FindExecutableA(const char *lpFile, const char *lpDirectory, char *lpResult)
{
    char path[4096], dir[4096], mime[512], desktop[512], file[4096], line[4096], xdg[4096];
    const char *home = getenv("HOME"), *data_home = getenv("XDG_DATA_HOME"), *data_dirs = getenv("XDG_DATA_DIRS");
    char dirs[8192], *d, *save;
    FILE *f = NULL;
    *lpResult = 0;
    if (!lpFile) return SE_ERR_FNF;
    unix_path(lpDirectory ? lpDirectory : "", NULL, dir, sizeof dir);
    unix_path(lpFile, access(dir, F_OK) ? "" : dir, path, sizeof path);
    if (access(path, F_OK)) return SE_ERR_FNF;
    if (is_program(path)) { snprintf(lpResult, 260, "%s", path); return SE_OK; }
    if (!which("xdg-mime", xdg, sizeof xdg)) return SE_ERR_NOASSOC;
    {
        char *q1[] = { xdg, "query", "filetype", path, NULL };
        char *q2[] = { xdg, "query", "default", mime, NULL };
        if (!capture(q1, mime, sizeof mime) || !capture(q2, desktop, sizeof desktop)) return SE_ERR_NOASSOC;
    }
    snprintf(dirs, sizeof dirs, "%s%s%s:%s", data_home ? data_home : home ? home : "", data_home ? "" : "/.local/share",
             "", data_dirs && *data_dirs ? data_dirs : "/usr/local/share:/usr/share");
    for (d = strtok_r(dirs, ":", &save); d && !f; d = strtok_r(NULL, ":", &save)) {
        snprintf(file, sizeof file, "%s/applications/%s", d, desktop);
        f = fopen(file, "r");
    }
    if (!f) return SE_ERR_NOASSOC;
    while (fgets(line, sizeof line, f)) {
        if (!strncmp(line, "Exec=", 5)) {
            char *prog = line + 5, *end;
            if (*prog == '"') end = strchr(++prog, '"'); else end = prog + strcspn(prog, " \t\r\n");
            if (end) *end = 0;
            if (which(prog, file, sizeof file)) snprintf(lpResult, 260, "%s", file);
            break;
        }
    }
    fclose(f);
    return *lpResult ? SE_OK : SE_ERR_NOASSOC;
}
