/* kernel32.c - stand-in for the Windows kernel32 INI-file and time calls
 * (GetPrivateProfileString, GetPrivateProfileInt, WritePrivateProfileString,
 * GetSystemTime), so the program runs under Mono on Linux.
 * The vbproj builds it into the output folder as libkernel32.so on non-Windows
 * machines, where Mono binds the VB `Declare ... Lib "kernel32"` calls to it
 * by their plain names; strings arrive as UTF-8 char*.
 * Build: gcc -shared -fPIC -O2 -o libkernel32.so kernel32.c */
#define _POSIX_C_SOURCE 200809L
#include <dirent.h>
#include <errno.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>
#include <unistd.h>

#define PATH_LEN 4096

/* Windows path -> Linux path: '\' becomes '/', and the file name matches
   case-insensitively in its folder; with no match the path is used as given. */
static int fix_path(const char *in, char *out)
{
    char dir[PATH_LEN];
    if (strlen(in) >= PATH_LEN) return 0;
    strcpy(out, in);
    for (char *p = out; *p; p++)
        if (*p == '\\') *p = '/';
    if (access(out, F_OK) == 0) return 1;          /* exact name exists */
    char *slash = strrchr(out, '/'), *name = slash ? slash + 1 : out;
    if (!slash) strcpy(dir, ".");
    else if (slash == out) strcpy(dir, "/");
    else { memcpy(dir, out, slash - out); dir[slash - out] = 0; }
    DIR *d = opendir(dir);
    if (!d) return 1;
    for (struct dirent *e; (e = readdir(d)) != NULL; )
        if (strcasecmp(e->d_name, name) == 0) {    /* same length, so it fits */
            strcpy(name, e->d_name);
            break;
        }
    closedir(d);
    return 1;
}

/* Whole file as a NUL-terminated buffer; NULL with errno ENOENT if missing. */
static char *load(const char *path, size_t *len)
{
    FILE *f = fopen(path, "rb");
    if (!f) return NULL;
    char *buf = NULL;
    long n = fseek(f, 0, SEEK_END) == 0 ? ftell(f) : -1;
    if (n >= 0 && fseek(f, 0, SEEK_SET) == 0 && (buf = malloc(n + 1)) != NULL) {
        *len = fread(buf, 1, n, f);
        buf[*len] = 0;
    }
    fclose(f);
    if (!buf) errno = EIO;
    return buf;
}

static int is_ws(char c) { return c == ' ' || c == '\t' || c == '\r'; }
static const char *skip_ws(const char *s, const char *e) { while (s < e && is_ws(*s)) s++; return s; }
static const char *trim_end(const char *s, const char *e) { while (e > s && is_ws(e[-1])) e--; return e; }

/* Case-insensitive compare of text [s, e) with string z. */
static int same(const char *s, const char *e, const char *z)
{
    size_t n = e - s;
    return strlen(z) == n && strncasecmp(s, z, n) == 0;
}

/* One line, trimmed: kind 1 = [name], 2 = name=value, 0 = anything else. */
typedef struct { int kind; const char *n, *ne, *v, *ve; } Line;

static Line parse(const char *s, const char *e)
{
    Line l = {0};
    s = skip_ws(s, e);
    e = trim_end(s, e);
    if (s == e || *s == ';') return l;
    const char *c = memchr(s, *s == '[' ? ']' : '=', e - s);
    if (!c) return l;
    l.kind = *s == '[' ? 1 : 2;
    l.n = skip_ws(s + (l.kind == 1), c);
    l.ne = trim_end(l.n, c);
    l.v = skip_ws(c + 1, e);
    l.ve = e;
    return l;
}

/* Result of a search: section found, its end (after its last non-blank
   line), and the key's value [v, ve) if found. Only the first matching
   section counts. */
typedef struct { int has_sec; const char *sec_end, *v, *ve; } Hit;

static int find(const char *buf, const char *sec, const char *key, Hit *h)
{
    memset(h, 0, sizeof *h);
    for (const char *p = buf; *p; ) {
        const char *e = strchr(p, '\n'), *next = e ? e + 1 : p + strlen(p);
        if (!e) e = next;
        Line l = parse(p, e);
        if (l.kind == 1) {
            if (h->has_sec) break;                 /* left our section */
            if (same(l.n, l.ne, sec)) { h->has_sec = 1; h->sec_end = next; }
        } else if (h->has_sec) {
            if (l.kind == 2 && same(l.n, l.ne, key)) { h->v = l.v; h->ve = l.ve; return 1; }
            if (skip_ws(p, e) < e) h->sec_end = next;
        }
        p = next;
    }
    return 0;
}

int GetPrivateProfileString(const char *sec, const char *key, const char *def,
                            char *out, unsigned size, const char *file)
{
    const char *v = def ? def : "", *ve = v + strlen(v);
    char path[PATH_LEN], *buf = NULL;
    size_t len, n = 0;
    Hit h;
    if (sec && key && file && fix_path(file, path) && (buf = load(path, &len)) != NULL
        && find(buf, sec, key, &h)) { v = h.v; ve = h.ve; }
    if (out && size) {
        n = (size_t)(ve - v) < size - 1 ? (size_t)(ve - v) : size - 1;
        memcpy(out, v, n);
        out[n] = 0;
    }
    free(buf);
    return (int)n;
}

int GetPrivateProfileInt(const char *sec, const char *key, int def, const char *file)
{
    char v[64], *p = v;
    long long n = 0;
    GetPrivateProfileString(sec, key, "", v, sizeof v, file);
    if (*p == '-') p++;
    if (*p < '0' || *p > '9') return def;
    while (*p >= '0' && *p <= '9' && n < 10000000000LL) n = n * 10 + (*p++ - '0');
    return (int)(v[0] == '-' ? -n : n);
}

/* Replace the key's value, or add key=value at the end of its section, or
   append the section; keeps all other bytes. New lines use CRLF if the file
   already has any, else LF. */
int WritePrivateProfileString(const char *sec, const char *key, const char *val, const char *file)
{
    char path[PATH_LEN], *buf;
    size_t len = 0;
    Hit h;
    if (!sec || !key || !val || !file || !fix_path(file, path)) return 0;
    if (!(buf = load(path, &len)) && (errno != ENOENT || !(buf = calloc(1, 1)))) return 0;
    const char *nl = strstr(buf, "\r\n") ? "\r\n" : "\n", *cut, *rest;
    int found = find(buf, sec, key, &h);
    if (found) { cut = h.v; rest = h.ve; }
    else cut = rest = h.has_sec ? h.sec_end : buf + len;
    FILE *f = fopen(path, "wb");
    if (!f) { free(buf); return 0; }
    fwrite(buf, 1, cut - buf, f);
    if (found) fputs(val, f);
    else {
        if (cut > buf && cut[-1] != '\n') fputs(nl, f);
        if (!h.has_sec) fprintf(f, "[%s]%s", sec, nl);
        fprintf(f, "%s=%s%s", key, val, nl);
    }
    fwrite(rest, 1, buf + len - rest, f);
    int ok = !ferror(f);
    ok = (fclose(f) == 0) && ok;
    free(buf);
    return ok;
}

/* Same layout as the Windows SYSTEMTIME: 8 16-bit fields. */
typedef struct {
    unsigned short wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds;
} SYSTEMTIME;

/* Current time in UTC; day of week 0 = Sunday. */
void GetSystemTime(SYSTEMTIME *st)
{
    struct timespec ts;
    struct tm tm;
    if (!st) return;
    clock_gettime(CLOCK_REALTIME, &ts);
    gmtime_r(&ts.tv_sec, &tm);
    st->wYear = tm.tm_year + 1900;
    st->wMonth = tm.tm_mon + 1;
    st->wDayOfWeek = tm.tm_wday;
    st->wDay = tm.tm_mday;
    st->wHour = tm.tm_hour;
    st->wMinute = tm.tm_min;
    st->wSecond = tm.tm_sec;
    st->wMilliseconds = ts.tv_nsec / 1000000;
}
