/* Stand-in for Windows' path handling, preloaded (LD_PRELOAD) into the programs and tests: the code
 * builds its paths with backslashes (Application.StartupPath & "\ErrorLog\..."), which Mono 6.8
 * takes as parts of one file name (MONO_IOMAP maps them only when a file is opened). This library
 * answers the C library's path calls that Mono, its native helpers and libgdiplus make, with each
 * backslash turned into a slash, and hands every call on to the C library. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <fcntl.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <dirent.h>
#include <unistd.h>
#include <sys/stat.h>
#include <sys/time.h>

/* The path with slashes, in buf when it holds a backslash, else the path itself. */
static const char *fix(const char *path, char *buf)
{
    size_t i, n;
    if (!path || !strchr(path, '\\') || (n = strlen(path)) >= 4096) return path;
    for (i = 0; i <= n; i++) buf[i] = path[i] == '\\' ? '/' : path[i];
    return buf;
}

#define REAL(name) static __typeof__(name) *real; if (!real) real = dlsym(RTLD_NEXT, #name)
#define ONE(ret, name, params, args) \
    ret name params { char b[4096]; REAL(name); path = fix(path, b); return real args; }
#define TWO(ret, name, params, args) \
    ret name params { char b[4096], c[4096]; REAL(name); from = fix(from, b); to = fix(to, c); return real args; }

ONE(FILE *, fopen, (const char *path, const char *mode), (path, mode))
ONE(int, stat, (const char *path, struct stat *st), (path, st))
ONE(int, lstat, (const char *path, struct stat *st), (path, st))
ONE(int, access, (const char *path, int mode), (path, mode))
ONE(int, rmdir, (const char *path), (path))
ONE(int, unlink, (const char *path), (path))
ONE(int, remove, (const char *path), (path))
ONE(int, chdir, (const char *path), (path))
ONE(int, chmod, (const char *path, mode_t mode), (path, mode))
ONE(int, utimes, (const char *path, const struct timeval tv[2]), (path, tv))
ONE(DIR *, opendir, (const char *path), (path))
ONE(ssize_t, readlink, (const char *path, char *out, size_t size), (path, out, size))
ONE(char *, realpath, (const char *path, char *out), (path, out))
TWO(int, rename, (const char *from, const char *to), (from, to))
TWO(int, link, (const char *from, const char *to), (from, to))
TWO(int, symlink, (const char *from, const char *to), (from, to))

/* Mono takes "a\\b" for one name and makes no parent first: the parents are made here. */
int mkdir(const char *path, mode_t mode)
{
    char b[4096], *c;
    REAL(mkdir);
    if (fix(path, b) == path) return real(path, mode);
    for (c = strchr(b + 1, '/'); c; c = strchr(c + 1, '/')) {
        *c = 0;
        real(b, 0777);
        *c = '/';
    }
    return real(b, mode);
}

int open(const char *path, int flags, ...)
{
    char b[4096];
    mode_t mode = 0;
    REAL(open);
    if (flags & (O_CREAT | O_TMPFILE)) {
        va_list ap;
        va_start(ap, flags);
        mode = va_arg(ap, mode_t);
        va_end(ap);
    }
    return real(fix(path, b), flags, mode);
}
