/* Stand-in for the two INI functions of the Windows kernel32 library that ReadINI declares
   (GetPrivateProfileStringA, WritePrivateProfileStringA). Mono looks "kernel32" up as
   libkernel32.so. It reads and writes plain INI files: [Section] headers and key=value lines,
   names compared without case. A '\' in the file name is taken as a path separator. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *path_of(const char *name) {
    char *p = strdup(name);
    for (char *c = p; *c; c++) if (*c == '\\') *c = '/';
    return p;
}

static char *read_all(const char *name) {
    char *p = path_of(name);
    FILE *f = fopen(p, "rb");
    free(p);
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *s = malloc(n + 1);
    n = (long)fread(s, 1, n, f);
    s[n] = 0;
    fclose(f);
    return s;
}

/* Trims a line in place between b and e; returns its start and sets *len. */
static const char *trim(const char *b, const char *e, size_t *len) {
    while (b < e && isspace((unsigned char)*b)) b++;
    while (e > b && isspace((unsigned char)e[-1])) e--;
    *len = e - b;
    return b;
}

static int same(const char *a, size_t n, const char *b) {
    return strlen(b) == n && strncasecmp(a, b, n) == 0;
}

/* Finds the key's line in the section: sets vs and vn to its value, ls and le to the line, and
   send to the end of the section (where a new key goes). Returns 1 if the section exists. */
static int find(const char *s, const char *sec, const char *key, const char **vs, size_t *vn,
                const char **ls, const char **le, const char **send) {
    int in = 0, found = 0;
    *vs = NULL; *ls = NULL;
    for (const char *p = s; *p; ) {
        const char *e = strchr(p, '\n');
        if (!e) e = p + strlen(p);
        const char *next = *e ? e + 1 : e;
        size_t n;
        const char *t = trim(p, e, &n);
        if (n && t[0] == '[') {
            if (in) { *send = p; return 1; }
            const char *c = memchr(t, ']', n);
            size_t m;
            const char *name = trim(t + 1, c ? c : t + n, &m);
            in = same(name, m, sec);
            if (in) found = 1;
        } else if (in && n && t[0] != ';') {
            const char *q = memchr(t, '=', n);
            size_t kn;
            const char *k = trim(t, q ? q : t + n, &kn);
            if (q && same(k, kn, key) && !*vs) {
                *vs = trim(q + 1, t + n, vn);
                *ls = p; *le = next;
            }
        }
        if (in) *send = next;
        p = next;
    }
    return found;
}

int GetPrivateProfileStringA(const char *sec, const char *key, const char *def, char *buf,
                             int size, const char *file) {
    if (size <= 0) return 0;
    char *s = (sec && key) ? read_all(file) : NULL;
    const char *v = def ? def : "", *vs = NULL, *ls, *le, *send;
    size_t n;
    if (s && find(s, sec, key, &vs, &n, &ls, &le, &send) && vs) v = vs;
    else n = strlen(v);
    if (n > (size_t)size - 1) n = size - 1;
    memcpy(buf, v, n);
    buf[n] = 0;
    free(s);
    return (int)n;
}

int WritePrivateProfileStringA(const char *sec, const char *key, const char *val, const char *file) {
    if (!sec || !key) return 0;
    char *s = read_all(file);
    if (!s) s = strdup("");
    const char *vs, *ls, *le, *send;
    size_t vn;
    char *p = path_of(file);
    FILE *f = fopen(p, "wb");
    free(p);
    if (!f) { free(s); return 0; }
    if (!val) val = "";
    if (find(s, sec, key, &vs, &vn, &ls, &le, &send)) {
        if (ls) {
            fwrite(s, 1, ls - s, f);
            fprintf(f, "%s=%s\r\n", key, val);
            fputs(le, f);
        } else {
            fwrite(s, 1, send - s, f);
            if (send > s && send[-1] != '\n') fputs("\r\n", f);
            fprintf(f, "%s=%s\r\n", key, val);
            fputs(send, f);
        }
    } else {
        fputs(s, f);
        if (*s && s[strlen(s) - 1] != '\n') fputs("\r\n", f);
        fprintf(f, "[%s]\r\n%s=%s\r\n", sec, key, val);
    }
    fclose(f);
    free(s);
    return 1;
}
