/*
 * Stand-in for Windows kernel32: GetPrivateProfileStringA,
 * WritePrivateProfileStringA and GetSystemTime, as declared by pelmeDex
 * (DeINIs.vb, Equipo.vb). Mono maps "kernel32" to this library through
 * pelmeDex.dll.config.
 *
 * INI files: "[section]" headers and "key=value" lines; section and key names
 * are compared case-insensitively (ASCII and Latin-1 letters) after trimming
 * blanks; values are trimmed and one pair of surrounding quotes (" or ') is
 * dropped on read, as Windows does. Strings come from Mono as UTF-8 and are
 * stored as UTF-8; the read functions return the length in characters
 * (code points), which is what the managed string sees. Backslashes in the
 * file name become slashes; a relative name is relative to the current
 * directory. Lines written to a new file end in "\n"; an existing file that
 * uses "\r\n" keeps it.
 *
 * Mono passes a VB Declare's "ByVal x As String" as VBByRefStr and copies it
 * back into the caller's variable reading as many UTF-8 bytes as the string
 * has characters, so non-ASCII input strings come back cut short (or throw);
 * declaring the input parameters <MarshalAs(UnmanagedType.LPStr)> avoids that.
 * The lpReturnedString buffer (Chr(0) x nSize) comes back whole.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

typedef struct {
    char **line;  /* lines without their end-of-line characters */
    int n, cap;
    int crlf;     /* file used "\r\n" */
    int bom;      /* file started with a UTF-8 byte order mark */
} Ini;

static char *dupn(const char *s, size_t n)
{
    char *p = malloc(n + 1);
    memcpy(p, s, n);
    p[n] = 0;
    return p;
}

static char *win_path(const char *name)
{
    char *p = dupn(name, strlen(name)), *c;
    for (c = p; *c; c++)
        if (*c == '\\')
            *c = '/';
    return p;
}

static void ini_insert(Ini *ini, int at, char *s)
{
    if (ini->n == ini->cap) {
        ini->cap = ini->cap ? ini->cap * 2 : 16;
        ini->line = realloc(ini->line, ini->cap * sizeof(char *));
    }
    memmove(ini->line + at + 1, ini->line + at, (ini->n - at) * sizeof(char *));
    ini->line[at] = s;
    ini->n++;
}

static void ini_remove(Ini *ini, int at, int count)
{
    int i;
    for (i = at; i < at + count; i++)
        free(ini->line[i]);
    memmove(ini->line + at, ini->line + at + count, (ini->n - at - count) * sizeof(char *));
    ini->n -= count;
}

static void ini_free(Ini *ini)
{
    ini_remove(ini, 0, ini->n);
    free(ini->line);
}

/* Reads the file; a missing file gives an empty Ini. */
static void ini_load(Ini *ini, const char *path)
{
    FILE *f = fopen(path, "rb");
    char *buf = NULL, *p, *end;
    size_t len = 0, cap = 0, got;

    memset(ini, 0, sizeof(*ini));
    if (!f)
        return;
    do {
        if (len + 4096 > cap) {
            cap = (len + 4096) * 2;
            buf = realloc(buf, cap);
        }
        got = fread(buf + len, 1, cap - len, f);
        len += got;
    } while (got > 0);
    fclose(f);

    p = buf;
    end = buf + len;
    if (len >= 3 && memcmp(p, "\xEF\xBB\xBF", 3) == 0) {
        ini->bom = 1;
        p += 3;
    }
    while (p < end) {
        char *nl = memchr(p, '\n', end - p), *e = nl ? nl : end;
        if (e > p && e[-1] == '\r') {
            e--;
            ini->crlf = 1;
        }
        ini_insert(ini, ini->n, dupn(p, e - p));
        p = nl ? nl + 1 : end;
    }
    free(buf);
}

static int ini_save(Ini *ini, const char *path)
{
    FILE *f = fopen(path, "wb");
    int i, ok;
    if (!f)
        return 0;
    if (ini->bom)
        fputs("\xEF\xBB\xBF", f);
    for (i = 0; i < ini->n; i++) {
        fputs(ini->line[i], f);
        fputs(ini->crlf ? "\r\n" : "\n", f);
    }
    ok = !ferror(f);
    return fclose(f) == 0 && ok;
}

static int blank(char c)
{
    return c == ' ' || c == '\t';
}

/* Trims blanks off [*s, *s + *n). */
static void trim(const char **s, size_t *n)
{
    while (*n && blank(**s)) {
        (*s)++;
        (*n)--;
    }
    while (*n && blank((*s)[*n - 1]))
        (*n)--;
}

/* Next code point of UTF-8 text, folded to lower case for ASCII and Latin-1. */
static unsigned fold_next(const unsigned char **s, const unsigned char *end)
{
    const unsigned char *p = *s;
    unsigned c = *p++;
    if (c >= 0xC0 && c < 0xE0 && p < end && (*p & 0xC0) == 0x80)
        c = ((c & 0x1F) << 6) | (*p++ & 0x3F);
    *s = p;
    if ((c >= 'A' && c <= 'Z') || (c >= 0xC0 && c <= 0xDE && c != 0xD7))
        c += 0x20;
    return c;
}

/* Case-insensitive comparison of the name [s, s + n) with the C string name. */
static int same_name(const char *s, size_t n, const char *name)
{
    const unsigned char *a = (const unsigned char *)s, *ae = a + n;
    const unsigned char *b, *be;
    size_t m = strlen(name);
    trim(&name, &m);
    b = (const unsigned char *)name;
    be = b + m;
    while (a < ae && b < be)
        if (fold_next(&a, ae) != fold_next(&b, be))
            return 0;
    return a == ae && b == be;
}

/* If the line is a section header, returns 1 and its trimmed name. */
static int is_section(const char *line, const char **name, size_t *n)
{
    const char *close;
    while (blank(*line))
        line++;
    if (*line != '[')
        return 0;
    line++;
    close = strchr(line, ']');
    *name = line;
    *n = close ? (size_t)(close - line) : strlen(line);
    trim(name, n);
    return 1;
}

/* If the line is "key=value", returns 1 with the trimmed key and value. */
static int is_key(const char *line, const char **key, size_t *kn, const char **val, size_t *vn)
{
    const char *eq = strchr(line, '=');
    if (!eq)
        return 0;
    *key = line;
    *kn = eq - line;
    trim(key, kn);
    *val = eq + 1;
    *vn = strlen(eq + 1);
    trim(val, vn);
    return 1;
}

/* Finds the section: returns the header's index (-1 if missing) and sets *end
   to the index of the next header or the line count. */
static int find_section(Ini *ini, const char *section, int *end)
{
    int i, start = -1;
    const char *name;
    size_t n;
    for (i = 0; i < ini->n; i++) {
        if (!is_section(ini->line[i], &name, &n))
            continue;
        if (start >= 0)
            break;
        if (same_name(name, n, section))
            start = i;
    }
    *end = i;
    return start;
}

/* Finds the key's line within the lines (start, end), or -1. */
static int find_key(Ini *ini, int start, int end, const char *key)
{
    const char *k, *v;
    size_t kn, vn;
    int i;
    for (i = start + 1; i < end; i++)
        if (is_key(ini->line[i], &k, &kn, &v, &vn) && same_name(k, kn, key))
            return i;
    return -1;
}

/* Copies at most size - 1 bytes, cut on a character boundary, and a NUL;
   returns the number of characters copied. */
static int copy_out(char *dst, int size, const char *src, size_t n)
{
    size_t i;
    int chars = 0;
    if (n > (size_t)size - 1) {
        n = size - 1;
        while (n > 0 && (src[n] & 0xC0) == 0x80)
            n--;
    }
    memcpy(dst, src, n);
    dst[n] = 0;
    for (i = 0; i < n; i++)
        if ((src[i] & 0xC0) != 0x80)
            chars++;
    return chars;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *out, int size, const char *file)
{
    Ini ini;
    char *path;
    const char *v = def ? def : "", *k;
    size_t vn = strlen(v), kn;
    int start, end, i, r;

    if (!out || size <= 0)
        return 0;
    while (vn && v[vn - 1] == ' ')  /* Windows drops trailing blanks of the default */
        vn--;
    if (!section || !key || !file)
        return copy_out(out, size, v, vn);

    path = win_path(file);
    ini_load(&ini, path);
    free(path);
    start = find_section(&ini, section, &end);
    i = start < 0 ? -1 : find_key(&ini, start, end, key);
    if (i >= 0) {
        is_key(ini.line[i], &k, &kn, &v, &vn);
        if (vn >= 2 && (v[0] == '"' || v[0] == '\'') && v[vn - 1] == v[0]) {
            v++;
            vn -= 2;
        }
    }
    r = copy_out(out, size, v, vn);
    ini_free(&ini);
    return r;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    Ini ini;
    char *path, *line;
    int start, end, i, ok;

    if (!section || !file)
        return 0;
    path = win_path(file);
    ini_load(&ini, path);
    start = find_section(&ini, section, &end);

    i = start < 0 || !key ? -1 : find_key(&ini, start, end, key);
    if (!key || !value) {                    /* delete the section or the key */
        if (!key && start >= 0)
            ini_remove(&ini, start, end - start);
        else if (key && i >= 0)
            ini_remove(&ini, i, 1);
        else {                               /* nothing to delete: leave the file alone */
            ini_free(&ini);
            free(path);
            return 1;
        }
    } else {
        line = malloc(strlen(key) + strlen(value) + 2);
        sprintf(line, "%s=%s", key, value);
        if (start < 0) {                     /* new section at the end */
            char *hdr = malloc(strlen(section) + 3);
            sprintf(hdr, "[%s]", section);
            ini_insert(&ini, ini.n, hdr);
            ini_insert(&ini, ini.n, line);
        } else if (i >= 0) {                 /* replace the value, keep the key's spelling */
            const char *k, *v;
            size_t kn, vn;
            is_key(ini.line[i], &k, &kn, &v, &vn);
            line = realloc(line, kn + strlen(value) + 2);
            sprintf(line, "%.*s=%s", (int)kn, k, value);
            free(ini.line[i]);
            ini.line[i] = line;
        } else {                             /* after the section's last non-blank line */
            i = end;
            while (i > start + 1) {
                const char *s = ini.line[i - 1];
                while (blank(*s))
                    s++;
                if (*s)
                    break;
                i--;
            }
            ini_insert(&ini, i, line);
        }
    }
    ok = ini_save(&ini, path);
    ini_free(&ini);
    free(path);
    return ok;
}

typedef struct {
    unsigned short wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds;
} SYSTEMTIME;

void GetSystemTime(SYSTEMTIME *st)
{
    struct timespec ts;
    struct tm tm;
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
