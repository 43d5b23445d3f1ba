/* Stand-in for the two profile calls of Windows' kernel32.dll that GenialSiS makes, built to
 * libkernel32.so: they read and write INI files for real. Section and key names match without
 * case, backslashes in the file's path are taken as slashes. Strings come and go as UTF-8; the
 * count returned is in characters. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\')
            *c = '/';
    return p;
}

static char *slurp(const char *path)
{
    char *file = unix_path(path), *data;
    FILE *f = fopen(file, "rb");
    long n = 0;
    free(file);
    if (f) {
        fseek(f, 0, SEEK_END);
        n = ftell(f);
        rewind(f);
    }
    data = calloc(n + 1, 1);
    if (f) {
        n = fread(data, 1, n, f);
        fclose(f);
    }
    return data;
}

/* The bounds of a line, leading and trailing white space left out. */
static void trim(const char **start, const char **end)
{
    while (*start < *end && isspace((unsigned char)**start))
        (*start)++;
    while (*end > *start && isspace((unsigned char)(*end)[-1]))
        (*end)--;
}

static int same(const char *start, const char *end, const char *name)
{
    return (size_t)(end - start) == strlen(name) && strncasecmp(start, name, end - start) == 0;
}

/* Finds key in section: *value and *value_end bound its value, *line and *line_end its line;
 * *section_end is where the section's last line ends (NULL when the section isn't there). */
static int find(char *data, const char *section, const char *key, char **value, char **value_end,
                char **line, char **line_end, char **section_end)
{
    char *p = data;
    int inside = 0;
    *section_end = NULL;
    while (*p) {
        char *eol = strchr(p, '\n');
        const char *s = p, *e;
        if (!eol)
            eol = p + strlen(p);
        e = eol;
        trim(&s, &e);
        if (*s == '[') {
            const char *name = s + 1, *name_end = memchr(s, ']', e - s);
            if (name_end) {
                trim(&name, &name_end);
                inside = same(name, name_end, section);
            }
        } else if (inside && e > s && *s != ';') {
            const char *eq = memchr(s, '=', e - s), *k = s, *k_end = eq;
            if (eq) {
                trim(&k, &k_end);
                if (same(k, k_end, key)) {
                    const char *v = eq + 1, *v_end = e;
                    trim(&v, &v_end);
                    *value = (char *)v, *value_end = (char *)v_end, *line = p, *line_end = eol;
                    return 1;
                }
            }
        }
        if (inside)
            *section_end = *eol ? eol + 1 : eol;
        p = *eol ? eol + 1 : eol;
    }
    return 0;
}

int GetPrivateProfileStringW(const char *section, const char *key, const char *fallback, char *out,
                             int size, const char *path)
{
    char *data = slurp(path), *value, *value_end, *line, *line_end, *section_end;
    const char *from = fallback ? fallback : "";
    size_t n, i;
    int chars = 0;
    if (section && key && find(data, section, key, &value, &value_end, &line, &line_end, &section_end))
        from = value, n = value_end - value;
    else
        n = strlen(from);
    if (size <= 0)
        n = 0;
    else if (n > (size_t)size - 1)
        n = size - 1;
    while (n > 0 && (from[n] & 0xC0) == 0x80 && n < strlen(from))
        n--; /* not inside a character */
    memcpy(out, from, n);
    out[n] = '\0';
    for (i = 0; i < n; i++)
        chars += (out[i] & 0xC0) != 0x80;
    free(data);
    return chars;
}

int WritePrivateProfileStringW(const char *section, const char *key, const char *value, const char *path)
{
    char *data = slurp(path), *v, *v_end, *line, *line_end, *section_end, *file;
    FILE *f;
    if (!section || !key || !value) {
        free(data);
        return 0;
    }
    file = unix_path(path);
    f = fopen(file, "wb");
    free(file);
    if (!f) {
        free(data);
        return 0;
    }
    if (find(data, section, key, &v, &v_end, &line, &line_end, &section_end)) {
        fwrite(data, 1, line - data, f);
        fprintf(f, "%s=%s", key, value);
        fputs(line_end, f);
    } else if (section_end) {
        fwrite(data, 1, section_end - data, f);
        if (section_end > data && section_end[-1] != '\n')
            fputs("\n", f);
        fprintf(f, "%s=%s\n", key, value);
        fputs(section_end, f);
    } else {
        fputs(data, f);
        if (*data && data[strlen(data) - 1] != '\n')
            fputs("\n", f);
        fprintf(f, "[%s]\n%s=%s\n", section, key, value);
    }
    fclose(f);
    free(data);
    return 1;
}
