/* Stand-in for Windows' kernel32, built as libkernel32.so so that Mono finds it for "kernel32".
   It holds only the two profile-string calls that both programs make, doing real INI work:
   sections and keys are matched case-insensitively, a backslash in the file name is a folder
   separator, a missing key gives the default, at most Size-1 characters are copied and their
   count is returned; writing replaces or adds the key and creates the section or file. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *unix_path(const char *name)
{
    char *p = strdup(name);
    for (char *c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static char *read_all(const char *name, size_t *n)
{
    char *p = unix_path(name);
    FILE *f = fopen(p, "rb");
    free(p);
    *n = 0;
    if (!f) return calloc(1, 1);
    fseek(f, 0, SEEK_END);
    long len = ftell(f);
    rewind(f);
    char *b = malloc(len + 1);
    *n = fread(b, 1, len, f);
    b[*n] = 0;
    fclose(f);
    return b;
}

static void trim(const char **s, const char **e)
{
    while (*s < *e && isspace((unsigned char)**s)) (*s)++;
    while (*e > *s && isspace((unsigned char)(*e)[-1])) (*e)--;
}

static int same(const char *s, const char *e, const char *name)
{
    trim(&s, &e);
    return (size_t)(e - s) == strlen(name) && strncasecmp(s, name, e - s) == 0;
}

/* Where the key stands: its line [line, line_end) and value [val, val_end), and sec_end, the
   offset after the section's last entry (-1 when the section is missing). */
struct place { long sec_end, line, line_end; const char *val, *val_end; };

static struct place find(const char *b, size_t n, const char *section, const char *key)
{
    struct place h = { -1, -1, -1, NULL, NULL };
    int inside = 0;
    for (size_t i = 0; i < n;) {
        size_t start = i;
        while (i < n && b[i] != '\n') i++;
        const char *s = b + start, *e = b + i;
        if (i < n) i++;
        trim(&s, &e);
        if (s == e || *s == ';') continue;
        if (*s == '[') {
            const char *close = memchr(s, ']', e - s);
            inside = close && same(s + 1, close, section);
            if (inside) h.sec_end = i;
            continue;
        }
        if (!inside) continue;
        h.sec_end = i;
        const char *eq = memchr(s, '=', e - s);
        if (eq && h.line < 0 && same(s, eq, key)) {
            h.line = start; h.line_end = i; h.val = eq + 1; h.val_end = e;
        }
    }
    return h;
}

unsigned int GetPrivateProfileString(const char *section, const char *key, const char *def,
                                     char *result, int size, const char *file)
{
    size_t n;
    char *b = read_all(file, &n);
    struct place h = find(b, n, section, key);
    const char *v = def ? def : "", *e = v + strlen(v);
    if (h.val) { v = h.val; e = h.val_end; trim(&v, &e); }
    unsigned int len = 0;
    if (size > 0) {
        len = (size_t)(e - v) < (size_t)size - 1 ? (unsigned int)(e - v) : (unsigned int)size - 1;
        memcpy(result, v, len);
        result[len] = 0;
    }
    free(b);
    return len;
}

int WritePrivateProfileString(const char *section, const char *key, const char *value, const char *file)
{
    size_t n;
    char *b = read_all(file, &n);
    struct place h = find(b, n, section, key);
    size_t at = h.line >= 0 ? (size_t)h.line : h.sec_end >= 0 ? (size_t)h.sec_end : n;
    size_t rest = h.line >= 0 ? (size_t)h.line_end : at;
    char *p = unix_path(file);
    FILE *f = fopen(p, "wb");
    free(p);
    if (!f) { free(b); return 0; }
    fwrite(b, 1, at, f);
    if (at > 0 && b[at - 1] != '\n') fputc('\n', f);
    if (h.sec_end < 0) fprintf(f, "[%s]\n", section);
    fprintf(f, "%s=%s\n", key, value);
    fwrite(b + rest, 1, n - rest, f);
    fclose(f);
    free(b);
    return 1;
}

unsigned int GetPrivateProfileStringA(const char *, const char *, const char *, char *, int, const char *)
    __attribute__((alias("GetPrivateProfileString")));
int WritePrivateProfileStringA(const char *, const char *, const char *, const char *)
    __attribute__((alias("WritePrivateProfileString")));
