/*
 * Stand-in for KERNEL32.DLL's INI profile-string calls, which this Linux/Mono host lacks.
 * Only GetPrivateProfileString(A) and WritePrivateProfileStringA are provided, with Windows'
 * INI behaviour for one section and key: the default when the file, section or key is missing,
 * the copied length returned, and on write the file, section and key made as needed and an
 * existing key replaced in place. Paths arrive with backslashes and are mapped to slashes.
 * Mono reaches it through a dllmap for kernel32.dll (see the README).
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\')
            *c = '/';
    return p;
}

static char *read_all(const char *path)
{
    FILE *f = fopen(path, "rb");
    long n;
    char *buf;
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    fseek(f, 0, SEEK_SET);
    buf = malloc(n + 1);
    n = (long)fread(buf, 1, n, f);
    buf[n] = '\0';
    fclose(f);
    return buf;
}

/* Trims blanks on both sides of [*s, *e). */
static void trim(const char **s, const char **e)
{
    while (*s < *e && isspace((unsigned char)**s))
        (*s)++;
    while (*e > *s && isspace((unsigned char)(*e)[-1]))
        (*e)--;
}

static int same(const char *s, const char *e, const char *name)
{
    return (size_t)(e - s) == strlen(name) && strncasecmp(s, name, e - s) == 0;
}

/*
 * Finds the key's line inside the section. Sets *sec_end to the end of the section's last line
 * (where a new key goes), or NULL when the section is missing; returns the key's line or NULL.
 */
static const char *find_key(const char *text, const char *section, const char *key,
                            const char **line_end, const char **sec_end)
{
    const char *p = text, *found = NULL;
    int in = 0;
    *sec_end = NULL;
    while (*p) {
        const char *eol = p + strcspn(p, "\r\n"), *next = eol;
        const char *s = p, *e = eol;
        while (*next == '\r' || *next == '\n')
            next++;
        trim(&s, &e);
        if (s < e && *s == '[') {
            const char *c = memchr(s, ']', e - s);
            if (in && c)
                break;
            if (c) {
                const char *ns = s + 1, *ne = c;
                trim(&ns, &ne);
                in = same(ns, ne, section);
                if (in)
                    *sec_end = next;
            }
        } else if (in) {
            const char *eq = memchr(s, '=', e - s);
            *sec_end = next;
            if (eq) {
                const char *ke = eq;
                trim(&s, &ke);
                if (same(s, ke, key) && !found) {
                    found = p;
                    *line_end = eol;
                }
            }
        }
        p = next;
    }
    return found;
}

static int get_profile(const char *section, const char *key, const char *def, char *out,
                       unsigned size, const char *file)
{
    char *path = unix_path(file), *text = read_all(path);
    const char *val = def ? def : "", *vend = val + strlen(val), *line, *line_end, *sec_end;
    unsigned n;
    if (text && section && key &&
        (line = find_key(text, section, key, &line_end, &sec_end)) != NULL) {
        val = memchr(line, '=', line_end - line) + 1;
        vend = line_end;
    }
    trim(&val, &vend);
    if (vend - val >= 2 && (*val == '"' || *val == '\'') && vend[-1] == *val) {
        val++;
        vend--;
    }
    n = (unsigned)(vend - val);
    if (size == 0)
        n = 0;
    else {
        if (n > size - 1)
            n = size - 1;
        memcpy(out, val, n);
        out[n] = '\0';
    }
    free(text);
    free(path);
    return (int)n;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def, char *out,
                             unsigned size, const char *file)
{
    return get_profile(section, key, def, out, size, file);
}

int GetPrivateProfileString(const char *section, const char *key, const char *def, char *out,
                            unsigned size, const char *file)
{
    return get_profile(section, key, def, out, size, file);
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    char *path = unix_path(file), *text = read_all(path);
    const char *line = NULL, *line_end = NULL, *sec_end = NULL, *tail;
    FILE *f;
    if (!section || !key) {
        free(text);
        free(path);
        return 0;
    }
    if (!text)
        text = strdup("");
    if (!value)
        value = "";
    line = find_key(text, section, key, &line_end, &sec_end);
    f = fopen(path, "wb");
    if (!f) {
        free(text);
        free(path);
        return 0;
    }
    if (line) {
        fwrite(text, 1, line - text, f);
        fprintf(f, "%s=%s", key, value);
        fputs(line_end, f);
    } else if (sec_end) {
        fwrite(text, 1, sec_end - text, f);
        if (sec_end > text && sec_end[-1] != '\n')
            fputs("\r\n", f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(sec_end, f);
    } else {
        tail = text + strlen(text);
        fputs(text, f);
        if (tail > text && tail[-1] != '\n')
            fputs("\r\n", f);
        fprintf(f, "[%s]\r\n%s=%s\r\n", section, key, value);
    }
    fclose(f);
    free(text);
    free(path);
    return 1;
}
