/* Stand-in for Windows' kernel32.dll, built as libkernel32.so for Mono on Linux. It holds only the
 * kernel32 functions that the program calls through its Declare lines, each doing the Windows work on the Linux
 * file system: INI values read and written (Get/WritePrivateProfileStringA), file attributes
 * and the volume serial number. Paths as MONO_IOMAP takes them: a drive
 * letter is dropped and '\' becomes '/'. Strings arrive as UTF-8 (Mono's ANSI marshalling), so
 * lengths handed back to the program count characters, as the one-byte ANSI code pages do.
 * Mono copies every string argument of a VB Declare back after the call, decoding as many bytes as
 * the string had characters; settle() cuts each input there on a whole character so that copy
 * cannot throw (the program passes copies of its strings, whose returned value it drops). */
#define _GNU_SOURCE
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sys/statvfs.h>
#include <unistd.h>

/* UTF-16 length of a UTF-8 string (4-byte characters are surrogate pairs). */
static size_t u16len(const char *s)
{
    size_t n = 0;
    for (; *s; s++)
        if ((*s & 0xC0) != 0x80) n += 1 + ((unsigned char)*s >= 0xF0);
    return n;
}

static void settle(char *s)
{
    size_t n, b;
    if (!s || (n = u16len(s)) >= strlen(s)) return;
    for (b = n; b && (s[b] & 0xC0) == 0x80; b--) ;
    memset(s + b, 0, n - b);
}

static char *unixpath(const char *p)
{
    char *s, *c;
    if (!p) p = "";
    if (isalpha((unsigned char)p[0]) && p[1] == ':') p += 2;
    s = strdup(p);
    for (c = s; *c; c++) if (*c == '\\') *c = '/';
    return s;
}

/* ---- INI files: the file is read into lines, changed, and written back whole ---- */
typedef struct { char **l; int n; } Ini;

static Ini ini_load(const char *path)
{
    Ini f = { NULL, 0 };
    char *line = NULL; size_t cap = 0; ssize_t len;
    FILE *fp = fopen(path, "r");
    if (!fp) return f;
    while ((len = getline(&line, &cap, fp)) >= 0) {
        while (len && (line[len - 1] == '\n' || line[len - 1] == '\r')) line[--len] = 0;
        f.l = realloc(f.l, (f.n + 1) * sizeof *f.l);
        f.l[f.n++] = strdup(line);
    }
    free(line); fclose(fp);
    return f;
}

static void ini_free(Ini *f) { while (f->n) free(f->l[--f->n]); free(f->l); }

/* Trims blanks around s[0..*len) and returns the new start. */
static const char *trim(const char *s, size_t *len)
{
    while (*len && isspace((unsigned char)*s)) s++, (*len)--;
    while (*len && isspace((unsigned char)s[*len - 1])) (*len)--;
    return s;
}

static int same(const char *s, size_t len, const char *name)
{
    return strlen(name) == len && strncasecmp(s, name, len) == 0;
}

/* Line of "[name]" (-1 if absent); *end = line of the next section or the end of the file. */
static int ini_section(Ini *f, const char *name, int *end)
{
    int i, s = -1;
    for (i = 0; i < f->n; i++) {
        size_t len = strlen(f->l[i]);
        const char *t = trim(f->l[i], &len), *r;
        if (len && *t == '[') {
            if (s >= 0) break;
            r = memchr(t, ']', len);
            len = r ? (size_t)(r - t - 1) : len - 1;
            t = trim(t + 1, &len);
            if (same(t, len, name)) s = i;
        }
    }
    *end = i;
    return s;
}

/* Line of "key=..." between lines s+1 and end (-1 if absent); *val = its value. */
static int ini_key(Ini *f, int s, int end, const char *key, const char **val)
{
    for (int i = s + 1; i < end; i++) {
        const char *eq = strchr(f->l[i], '=');
        size_t len = eq ? (size_t)(eq - f->l[i]) : 0;
        const char *t = trim(f->l[i], &len);
        if (eq && same(t, len, key)) { *val = eq + 1; return i; }
    }
    return -1;
}

/* Value of key (blanks and one pair of enclosing quotes removed) or, if there is none, the default
 * without trailing blanks, ended by NUL. Returns its length, or size-1 when it was cut to fit.
 * A null section or key (the lists of names) is not called by the program: it returns 0. */
static unsigned int get_string(const char *app, const char *key, const char *def,
                               char *buf, unsigned int size, const char *file)
{
    char *path = unixpath(file);
    Ini f = ini_load(path);
    const char *v = NULL, *t;
    size_t len;
    int end, s;
    free(path);
    if (!buf || !size) { ini_free(&f); return 0; }
    *buf = 0;
    if (!app || !key) { ini_free(&f); return 0; }
    s = ini_section(&f, app, &end);
    if (s >= 0 && ini_key(&f, s, end, key, &v) >= 0) {
        len = strlen(v);
        t = trim(v, &len);
        if (len >= 2 && (*t == '"' || *t == '\'') && t[len - 1] == *t) t++, len -= 2;
    } else {
        t = def ? def : "";
        len = strlen(t);
        while (len && t[len - 1] == ' ') len--;
    }
    if (len > size - 1) {
        for (len = size - 1; len && (t[len] & 0xC0) == 0x80; len--) ;
        memcpy(buf, t, len);
        buf[len] = 0;
        ini_free(&f);
        return size - 1;
    }
    memcpy(buf, t, len);
    buf[len] = 0;
    ini_free(&f);
    return (unsigned int)u16len(buf);
}

unsigned int GetPrivateProfileStringA(char *app, char *key, char *def, char *buf, unsigned int size,
                                      char *file)
{
    unsigned int r = get_string(app, key, def, buf, size, file);
    settle(app); settle(key); settle(def); settle(file);
    return r;
}

static void ini_put(Ini *f, int at, char *line)
{
    f->l = realloc(f->l, (f->n + 1) * sizeof *f->l);
    memmove(f->l + at + 1, f->l + at, (f->n - at) * sizeof *f->l);
    f->l[at] = line; f->n++;
}

/* Sets key=value in the section, both added at the end when absent; the file is created on the first
 * write. Nonzero on success. Deleting (a null key or value) is not called by the program: a VB
 * Declare under Mono cannot pass Nothing. */
static int put_string(const char *app, const char *key, const char *str, const char *file)
{
    char *path, *line = NULL, *head = NULL;
    const char *v;
    int end, s, k, ok = 0;
    Ini f;
    FILE *fp;
    if (!app || !key || !str || asprintf(&line, "%s=%s", key, str) < 0) return 0;
    path = unixpath(file);
    f = ini_load(path);
    s = ini_section(&f, app, &end);
    k = s >= 0 ? ini_key(&f, s, end, key, &v) : -1;
    if (k >= 0) { free(f.l[k]); f.l[k] = line; }
    else {
        if (s < 0 && asprintf(&head, "[%s]", app) >= 0) {
            ini_put(&f, f.n, head);
            s = f.n - 1;
            end = f.n;
        }
        while (end > s + 1 && !*f.l[end - 1]) end--;   /* after the section's last non-blank line */
        ini_put(&f, end, line);
    }
    if ((fp = fopen(path, "w"))) {
        for (int i = 0; i < f.n; i++) fprintf(fp, "%s\r\n", f.l[i]);
        ok = fclose(fp) == 0;
    }
    free(path); ini_free(&f);
    return ok;
}

int WritePrivateProfileStringA(char *app, char *key, char *str, char *file)
{
    int r = put_string(app, key, str, file);
    settle(app); settle(key); settle(str); settle(file);
    return r;
}

/* ---- files and volumes ---- */
#define INVALID_FILE_ATTRIBUTES 0xFFFFFFFFu

/* FILE_ATTRIBUTE_DIRECTORY (0x10) or ARCHIVE (0x20), plus READONLY (1) when not writable. */
unsigned int GetFileAttributesA(char *name)
{
    struct stat st;
    char *p = unixpath(name);
    unsigned int a = INVALID_FILE_ATTRIBUTES;
    if (stat(p, &st) == 0)
        a = (S_ISDIR(st.st_mode) ? 0x10 : 0x20) | (access(p, W_OK) ? 1 : 0);
    free(p);
    settle(name);
    return a;
}

/* Reads the file system data of the volume holding root; nonzero on success. */
static int volume(char *root, struct statvfs *v, struct stat *st)
{
    char *p = unixpath(root);
    int r = statvfs(*p ? p : ".", v) == 0 && stat(*p ? p : ".", st) == 0;
    free(p);
    settle(root);
    return r;
}

/* The serial number is the file system id (the device number where that is 0); Linux keeps no
 * volume label, so the name buffers receive empty strings. */
int GetVolumeInformationA(char *root, char *name, unsigned int nname, unsigned int *serial,
                          unsigned int *maxlen, unsigned int *flags, char *fsname, unsigned int nfs)
{
    struct statvfs v;
    struct stat st;
    unsigned long long id;
    if (!volume(root, &v, &st)) return 0;
    id = v.f_fsid ? (unsigned long long)v.f_fsid : (unsigned long long)st.st_dev;
    if (serial) *serial = (unsigned int)(id ^ (id >> 32));
    if (maxlen) *maxlen = (unsigned int)v.f_namemax;
    if (flags) *flags = 3;   /* FILE_CASE_SENSITIVE_SEARCH | FILE_CASE_PRESERVED_NAMES */
    if (name && nname) *name = 0;
    if (fsname && nfs) *fsname = 0;
    return 1;
}
