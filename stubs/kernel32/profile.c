/* Stand-in for the two profile calls of Windows' kernel32 that the program Declares
 * (GetPrivateProfileStringA, WritePrivateProfileStringA). Mono loads `Lib "kernel32"` as
 * libkernel32.so from the program's folder; this library reads and writes the same INI files:
 * sections and keys compared without case, the default copied when the file, section or key
 * is missing, values cut to fit the buffer, backslashes in the path taken as separators. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *read_all(const char *name, char *path)
{
    char *p, *text;
    long n;
    FILE *f;
    strncpy(path, name, 4095);
    path[4095] = 0;
    for (p = path; *p; p++)
        if (*p == '\\') *p = '/';
    f = fopen(path, "rb");
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    fseek(f, 0, SEEK_SET);
    text = calloc(n + 1, 1);
    n = fread(text, 1, n, f);
    fclose(f);
    return text;
}

/* Trims the span [*s, *e) of blanks; returns its length. */
static int trim(const char **s, const char **e)
{
    while (*s < *e && isspace((unsigned char)**s)) (*s)++;
    while (*e > *s && isspace((unsigned char)(*e)[-1])) (*e)--;
    return (int)(*e - *s);
}

static int same(const char *s, int n, const char *name)
{
    return (int)strlen(name) == n && strncasecmp(s, name, n) == 0;
}

/* Finds the key's line in the section. Sets *value to the trimmed value and *vlen to its length,
 * *line and *next to the line's bounds, and *end to where the section ends; returns 1 when
 * the key is there, 0 when only the section is, -1 when neither is. */
static int find(const char *text, const char *section, const char *key, const char **value, int *vlen,
                const char **line, const char **next, const char **end)
{
    const char *p = text, *eol, *s, *e;
    int in = 0, found = -1;
    *end = NULL;
    while (*p) {
        eol = strchr(p, '\n');
        if (!eol) eol = p + strlen(p);
        s = p; e = eol;
        trim(&s, &e);
        if (s < e && *s == '[') {
            if (in) { *end = p; return 0; }
            const char *c = memchr(s, ']', e - s);
            if (c) {
                s++;
                trim(&s, &c);
                if (same(s, (int)(c - s), section)) in = 1, found = 0;
            }
        } else if (in && s < e && *s != ';') {
            const char *eq = memchr(s, '=', e - s), *v;
            if (eq) {
                v = eq + 1;
                trim(&s, &eq);
                if (same(s, (int)(eq - s), key)) {
                    *vlen = trim(&v, &e);
                    *value = v; *line = p; *next = *eol ? eol + 1 : eol;
                    return 1;
                }
            }
        }
        p = *eol ? eol + 1 : eol;
    }
    *end = p;
    return found;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def, char *buf, int size,
                             const char *file)
{
    char path[4096];
    char *text = read_all(file, path);
    const char *value = def ? def : "", *line, *next, *end;
    int n = (int)strlen(value);
    if (size <= 0) { free(text); return 0; }
    if (text && find(text, section, key, &value, &n, &line, &next, &end) != 1) {
        value = def ? def : "";
        n = (int)strlen(value);
    }
    if (n > size - 1) n = size - 1;
    memcpy(buf, value, n);
    buf[n] = 0;
    free(text);
    return n;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    char path[4096];
    char *text = read_all(file, path);
    const char *v, *line, *next, *end;
    int n, at;
    FILE *f;
    if (!text) text = calloc(1, 1);
    at = find(text, section, key, &v, &n, &line, &next, &end);
    f = fopen(path, "wb");
    if (!f) { free(text); return 0; }
    if (at == 1) {
        fwrite(text, 1, line - text, f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(next, f);
    } else if (at == 0) {
        fwrite(text, 1, end - text, f);
        if (end > text && end[-1] != '\n') fputs("\r\n", f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(end, f);
    } else {
        fputs(text, f);
        if (*text && text[strlen(text) - 1] != '\n') fputs("\r\n", f);
        fprintf(f, "[%s]\r\n%s=%s\r\n", section, key, value);
    }
    fclose(f);
    free(text);
    return 1;
}
