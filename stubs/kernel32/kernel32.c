/* Stand-in for KERNEL32.DLL's profile calls, for Linux: Mono maps Form1's DllImport("KERNEL32.DLL")
   here through L2logtoLepss.exe.config. It is not Windows' code: it reads and writes plain INI files
   for the two calls Form1 makes. Strings arrive as UTF-8, and a backslash in a file name is a path
   separator, as on Windows. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static FILE *open_ini(const char *name, const char *mode) {
    char *path = strdup(name), *c;
    FILE *f;
    for (c = path; *c; c++)
        if (*c == '\\') *c = '/';
    f = fopen(path, mode);
    free(path);
    return f;
}

/* The whole file, NUL-ended, or NULL when it can't be read. */
static char *load(const char *name, long *len) {
    FILE *f = open_ini(name, "rb");
    char *buf;
    *len = 0;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    *len = ftell(f);
    rewind(f);
    buf = malloc(*len + 1);
    *len = (long)fread(buf, 1, *len, f);
    buf[*len] = 0;
    fclose(f);
    return buf;
}

/* Cuts spaces and tabs off both ends of [*s, *e). */
static void trim(const char **s, const char **e) {
    while (*s < *e && isblank((unsigned char)**s)) (*s)++;
    while (*e > *s && isblank((unsigned char)(*e)[-1])) (*e)--;
}

/* True when [s, e), trimmed, is name, ASCII case ignored. */
static int same(const char *s, const char *e, const char *name) {
    trim(&s, &e);
    return (size_t)(e - s) == strlen(name) && strncasecmp(s, name, e - s) == 0;
}

/* Where key stands in section: line to end is its line (without the line ending), value where its
   value begins. insert is where a missing key goes (after the section's last non-blank line), -1
   when the section is missing. */
typedef struct { long line, end, value, insert; } spot;

static spot find(const char *buf, long len, const char *section, const char *key) {
    spot s = { -1, -1, -1, -1 };
    int in = 0;
    long at = 0;
    while (at < len) {
        long end = at, next;
        const char *l, *e;
        while (end < len && buf[end] != '\n') end++;
        next = end < len ? end + 1 : len;
        if (end > at && buf[end - 1] == '\r') end--;
        l = buf + at;
        e = buf + end;
        trim(&l, &e);
        if (l < e && *l == '[') {
            const char *close = memchr(l, ']', e - l);
            in = close && same(l + 1, close, section);
            if (in) s.insert = next;
        } else if (in && l < e) {
            const char *eq = memchr(l, '=', e - l);
            if (eq && same(l, eq, key)) {
                s.line = at;
                s.end = end;
                s.value = eq + 1 - buf;
                return s;
            }
            s.insert = next;
        }
        at = next;
    }
    return s;
}

int GetPrivateProfileString(const char *app, const char *key, const char *def, char *out, int size,
                            const char *file) {
    long len, n;
    char *buf = load(file, &len);
    const char *v = def ? def : "", *e = v + strlen(v);
    spot s = { -1 };
    if (buf) s = find(buf, len, app, key);
    if (s.line >= 0) {
        v = buf + s.value;
        e = buf + s.end;
    }
    trim(&v, &e);
    n = e - v;
    if (size <= 0) n = 0;
    else {
        if (n > size - 1) n = size - 1;
        memcpy(out, v, n);
        out[n] = 0;
    }
    free(buf);
    return (int)n;
}

int WritePrivateProfileString(const char *app, const char *key, const char *val, const char *file) {
    long len, at;
    char *buf = load(file, &len);
    const char *eol;
    spot s;
    FILE *f;
    int ok;
    if (!buf) buf = calloc(1, 1);
    s = find(buf, len, app, key);
    eol = strchr(buf, '\n') && !strstr(buf, "\r\n") ? "\n" : "\r\n";
    f = open_ini(file, "wb");
    if (!f) {
        free(buf);
        return 0;
    }
    if (s.line >= 0) {
        fwrite(buf, 1, s.line, f);
        fprintf(f, "%s=%s", key, val);
        at = s.end;
    } else {
        at = s.insert >= 0 ? s.insert : len;
        fwrite(buf, 1, at, f);
        if (at > 0 && buf[at - 1] != '\n') fputs(eol, f);
        if (s.insert < 0) fprintf(f, "[%s]%s", app, eol);
        fprintf(f, "%s=%s%s", key, val, eol);
    }
    fwrite(buf + at, 1, len - at, f);
    ok = fclose(f) == 0;
    free(buf);
    return ok;
}
