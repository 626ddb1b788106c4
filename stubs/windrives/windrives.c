/*
 * Stand-in for what Windows gives FileExplorer: drive letters (C:\, D:\ ...) and shell32's
 * SHFileOperation. Preloaded into Mono with LD_PRELOAD by stubs/start and the tests.
 *
 * - A path holding a drive ("C:\MP3 Catalogs\Rock", or "/cwd/C:\MP3 Catalogs/Rock" as Mono
 *   passes it) is rewritten to $WINDRIVES/C/MP3 Catalogs/Rock, with '\' turned into '/'. The
 *   letter is upper-cased, so "c:" and "C:" are one drive. Without WINDRIVES nothing changes.
 * - /proc/self/mountinfo lists one mount point per drive folder in $WINDRIVES, so that
 *   Directory.GetLogicalDrives gives "C:\", "D:\" ...
 * - statfs reports the drive named in WINCDROM (e.g. WINCDROM=D) as an ISO 9660 CD-ROM.
 * - SHFileOperation (FO_DELETE) moves the files to the recycle bin, $WINDRIVES/RECYCLER, or
 *   removes them when FOF_ALLOWUNDO is not set.
 * - Process.Start: Mono drops the drive of "c:\windows\explorer.exe" and tries "/windows/explorer.exe";
 *   such a path is looked up on drive C:. A document on the drives (a regular file that is not
 *   executable) counts as runnable, and running it starts $WINOPENER with its path, as Windows
 *   starts the program associated with the file's extension.
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <dirent.h>
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <limits.h>
#include <stdarg.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/mman.h>
#include <sys/stat.h>
#include <sys/statfs.h>
#include <sys/statvfs.h>
#include <sys/time.h>
#include <unistd.h>
#include <utime.h>

#define REAL(name) static __typeof__(name) *real_##name; \
    if (!real_##name) real_##name = (__typeof__(name) *)dlsym(RTLD_NEXT, #name)

/* Rewrites a drive path into buf; any other path is returned as it is. */
static const char *drive_path(const char *path, char *buf)
{
    const char *root = getenv("WINDRIVES");
    if (!path || !root || !*root)
        return path;
    for (const char *p = path; *p; p++) {
        if ((p == path || p[-1] == '/') && isalpha((unsigned char)p[0]) && p[1] == ':' &&
            (p[2] == '\\' || p[2] == '/' || p[2] == '\0')) {
            snprintf(buf, PATH_MAX, "%s/%c/%s", root, toupper((unsigned char)p[0]), p[2] ? p + 3 : "");
            for (char *q = buf + strlen(root); *q; q++)
                if (*q == '\\')
                    *q = '/';
            return buf;
        }
    }
    return path;
}

#define PATH1(ret, name, params, args) \
    ret name params { REAL(name); char b1[PATH_MAX]; path = drive_path(path, b1); return real_##name args; }
#define PATH2(ret, name, params, args) \
    ret name params { REAL(name); char b1[PATH_MAX], b2[PATH_MAX]; \
        from = drive_path(from, b1); to = drive_path(to, b2); return real_##name args; }

PATH1(int, lstat, (const char *path, struct stat *st), (path, st))
PATH1(DIR *, opendir, (const char *path), (path))
PATH1(int, mkdir, (const char *path, mode_t mode), (path, mode))
PATH1(int, rmdir, (const char *path), (path))
PATH1(int, unlink, (const char *path), (path))
PATH1(int, remove, (const char *path), (path))
PATH1(int, chmod, (const char *path, mode_t mode), (path, mode))
PATH1(int, chdir, (const char *path), (path))
PATH1(int, utimes, (const char *path, const struct timeval times[2]), (path, times))
PATH1(int, utime, (const char *path, const struct utimbuf *times), (path, times))
PATH1(int, statvfs, (const char *path, struct statvfs *buf), (path, buf))
PATH1(ssize_t, readlink, (const char *restrict path, char *restrict buf, size_t size), (path, buf, size))
PATH1(FILE *, fopen, (const char *restrict path, const char *restrict mode), (path, mode))
PATH2(int, rename, (const char *from, const char *to), (from, to))
PATH2(int, link, (const char *from, const char *to), (from, to))

/* A path that Process.Start stripped of its drive (absolute, not there, its first part on
 * drive C:) is looked up on drive C:; any other path goes through drive_path. */
static const char *program_path(const char *path, char *buf)
{
    REAL(stat);
    const char *root = getenv("WINDRIVES"), *mapped = drive_path(path, buf);
    struct stat st;
    if (mapped != path || !root || path[0] != '/' || real_stat(path, &st) == 0)
        return mapped;
    const char *end = strchr(path + 1, '/');
    snprintf(buf, PATH_MAX, "%s/C/%.*s", root, (int)(end ? end - path - 1 : (int)strlen(path + 1)), path + 1);
    if (real_stat(buf, &st) != 0)
        return path;
    snprintf(buf, PATH_MAX, "%s/C%s", root, path);
    return buf;
}

/* A regular file on the drives that is not executable. */
static int is_document(const char *path)
{
    REAL(stat);
    const char *root = getenv("WINDRIVES");
    size_t n = root ? strlen(root) : 0;
    struct stat st;
    return n && strncmp(path, root, n) == 0 && path[n] == '/' && real_stat(path, &st) == 0 &&
           S_ISREG(st.st_mode) && !(st.st_mode & 0111);
}

int stat(const char *path, struct stat *st)
{
    REAL(stat);
    char b1[PATH_MAX];
    return real_stat(program_path(path, b1), st);
}

/* Mono asks access(X_OK) before it runs a file: a document answers yes. */
int access(const char *path, int mode)
{
    REAL(access);
    char b1[PATH_MAX];
    path = program_path(path, b1);
    if ((mode & X_OK) && is_document(path))
        mode &= ~X_OK;
    return real_access(path, mode);
}

/* Running a document starts the document opener with its path. */
int execve(const char *path, char *const argv[], char *const envp[])
{
    REAL(execve);
    char b1[PATH_MAX];
    const char *opener = getenv("WINOPENER");
    path = program_path(path, b1);
    if (opener && is_document(path)) {
        char *const args[] = {(char *)opener, (char *)path, NULL};
        return real_execve(opener, args, envp);
    }
    return real_execve(path, argv, envp);
}

/* The drive named in WINCDROM answers as an ISO 9660 file system, which Mono calls a CD-ROM. */
int statfs(const char *path, struct statfs *buf)
{
    REAL(statfs);
    char b1[PATH_MAX], cd[PATH_MAX];
    const char *root = getenv("WINDRIVES"), *letter = getenv("WINCDROM");
    path = drive_path(path, b1);
    int result = real_statfs(path, buf);
    if (result == 0 && root && letter && *letter) {
        size_t n = (size_t)snprintf(cd, sizeof cd, "%s/%c", root, toupper((unsigned char)*letter));
        if (strncmp(path, cd, n) == 0 && (path[n] == '\0' || path[n] == '/'))
            buf->f_type = 0x9660;
    }
    return result;
}

static int compare_names(const void *a, const void *b)
{
    return strcmp(*(char *const *)a, *(char *const *)b);
}

/* A mount table with one line per drive folder (a single letter) in $WINDRIVES, in order. */
static int drive_mounts(void)
{
    DIR *dir = opendir(getenv("WINDRIVES"));
    if (!dir)
        return -1;
    char *names[26];
    int count = 0;
    struct dirent *entry;
    while ((entry = readdir(dir)) && count < 26)
        if (isupper((unsigned char)entry->d_name[0]) && entry->d_name[1] == '\0')
            names[count++] = strdup(entry->d_name);
    closedir(dir);
    qsort(names, count, sizeof names[0], compare_names);
    int fd = memfd_create("mountinfo", 0);
    for (int i = 0; i < count; i++) {
        dprintf(fd, "%d 1 0:%d / %s:\\134 rw - ext4 /dev/%s rw\n", i + 1, i + 1, names[i], names[i]);
        free(names[i]);
    }
    lseek(fd, 0, SEEK_SET);
    return fd;
}

int open(const char *path, int flags, ...)
{
    REAL(open);
    char b1[PATH_MAX];
    mode_t mode = 0;
    if (flags & (O_CREAT | O_TMPFILE)) {
        va_list args;
        va_start(args, flags);
        mode = va_arg(args, mode_t);
        va_end(args);
    }
    if (getenv("WINDRIVES") && strcmp(path, "/proc/self/mountinfo") == 0)
        return drive_mounts();
    return real_open(drive_path(path, b1), flags, mode);
}

/* The SHFILEOPSTRUCT as form1 declares it, with the marshaller's natural alignment. */
struct shfileopstruct {
    int32_t hwnd;
    int32_t func;
    const uint16_t *from;
    const uint16_t *to;
    int16_t flags;
    int32_t aborted;
    void *name_mappings;
    const uint16_t *progress_title;
};

#define FO_DELETE 3
#define FOF_ALLOWUNDO 0x40

/* One UTF-16 path of the list into UTF-8; returns where the next path starts. */
static const uint16_t *next_path(const uint16_t *s, char *out, size_t size)
{
    size_t n = 0;
    for (; *s; s++) {
        uint32_t c = *s;
        if (c >= 0xD800 && c < 0xDC00 && s[1] >= 0xDC00 && s[1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (*++s - 0xDC00);
        if (n + 4 >= size)
            continue;
        if (c < 0x80) {
            out[n++] = (char)c;
        } else if (c < 0x800) {
            out[n++] = (char)(0xC0 | c >> 6);
            out[n++] = (char)(0x80 | (c & 0x3F));
        } else if (c < 0x10000) {
            out[n++] = (char)(0xE0 | c >> 12);
            out[n++] = (char)(0x80 | (c >> 6 & 0x3F));
            out[n++] = (char)(0x80 | (c & 0x3F));
        } else {
            out[n++] = (char)(0xF0 | c >> 18);
            out[n++] = (char)(0x80 | (c >> 12 & 0x3F));
            out[n++] = (char)(0x80 | (c >> 6 & 0x3F));
            out[n++] = (char)(0x80 | (c & 0x3F));
        }
    }
    out[n] = '\0';
    return s + 1;
}

/* Moves path into $WINDRIVES/RECYCLER, under a new name when that one is taken. */
static int recycle(const char *path)
{
    const char *root = getenv("WINDRIVES");
    char bin[PATH_MAX], target[PATH_MAX];
    if (!root)
        return -1;
    snprintf(bin, sizeof bin, "%s/RECYCLER", root);
    mkdir(bin, 0755);
    const char *base = strrchr(path, '/');
    base = base ? base + 1 : path;
    snprintf(target, sizeof target, "%s/%s", bin, base);
    struct stat st;
    for (int i = 1; lstat(target, &st) == 0; i++)
        snprintf(target, sizeof target, "%s/%s.%d", bin, base, i);
    return rename(path, target);
}

int SHFileOperation(struct shfileopstruct *op)
{
    if (op->func != FO_DELETE || !op->from)
        return EINVAL;
    int failed = 0;
    const uint16_t *next = op->from;
    while (*next) {
        char name[PATH_MAX], b1[PATH_MAX];
        next = next_path(next, name, sizeof name);
        const char *path = drive_path(name, b1);
        if ((op->flags & FOF_ALLOWUNDO ? recycle(path) : remove(path)) != 0)
            failed = errno ? errno : EIO;
    }
    return failed;
}
