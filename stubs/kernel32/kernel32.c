/* Stands in for the two INI functions of Windows' kernel32, GetPrivateProfileStringA and
   WritePrivateProfileStringA, so that Mono can run Config's Declare calls on Linux.
   kernel32.targets builds it as libkernel32.so beside the calling assembly. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* Returns a copy of path with every backslash turned into '/'; the caller frees it. */
static char *unix_path(const char *path)
{
    char *s = strdup(path), *p;
    for (p = s; *p; p++)
        if (*p == '\\')
            *p = '/';
    return s;
}

/* Returns the whole file as a NUL-terminated string, or NULL if it cannot be opened. */
static char *load(const char *path)
{
    FILE *f = fopen(path, "rb");
    char *text;
    long len;
    if (f == NULL)
        return NULL;
    fseek(f, 0, SEEK_END);
    len = ftell(f);
    rewind(f);
    text = malloc(len + 1);
    len = fread(text, 1, len, f);
    text[len] = '\0';
    fclose(f);
    return text;
}

/* Narrows [*a, *b) to leave out leading and trailing whitespace. */
static void trim(const char **a, const char **b)
{
    while (*a < *b && isspace((unsigned char)**a))
        (*a)++;
    while (*b > *a && isspace((unsigned char)(*b)[-1]))
        (*b)--;
}

/* Tells whether [a, b), trimmed, equals name, ignoring case. */
static int same(const char *a, const char *b, const char *name)
{
    trim(&a, &b);
    return (size_t)(b - a) == strlen(name) && strncasecmp(a, name, b - a) == 0;
}

/* Looks for key in section app of text. If found, returns 1 with [*start, *end) the key's
   line and [*val, *vend) its trimmed value. Otherwise returns 0 with *start the offset just
   after the section's last non-blank line, or -1 if there is no such section. */
static int find(const char *text, const char *app, const char *key, long *start, long *end,
                const char **val, const char **vend)
{
    const char *p, *e, *next, *a, *b, *c;
    int in = 0;
    *start = -1;
    for (p = text; *p; p = next) {
        e = p + strcspn(p, "\n");
        next = *e ? e + 1 : e;
        a = p;
        b = e;
        trim(&a, &b);
        if (a < b && *a == '[') {
            c = memchr(a, ']', b - a);
            in = c != NULL && same(a + 1, c, app);
            if (in)
                *start = next - text;
        } else if (in && a < b) {
            *start = next - text;
            c = memchr(a, '=', b - a);
            if (c != NULL && same(a, c, key)) {
                *start = p - text;
                *end = next - text;
                *val = c + 1;
                *vend = b;
                trim(val, vend);
                return 1;
            }
        }
    }
    return 0;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *buf,
                             int size, const char *file)
{
    char *path = unix_path(file), *text = load(path);
    const char *val = def != NULL ? def : "", *vend = val + strlen(val);
    long start, end;
    int n;
    if (text != NULL)
        find(text, app, key, &start, &end, &val, &vend);
    n = vend - val;
    if (n > size - 1)
        n = size - 1;
    memcpy(buf, val, n);
    buf[n] = '\0';
    free(text);
    free(path);
    return n;
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *value,
                               const char *file)
{
    char *path = unix_path(file), *text = load(path);
    const char *val, *vend;
    long start, end;
    int found, section, ok = 0;
    FILE *f;
    if (text == NULL)
        text = calloc(1, 1);
    found = find(text, app, key, &start, &end, &val, &vend);
    section = start >= 0;
    if (!section)
        start = strlen(text);
    if (!found)
        end = start;
    f = fopen(path, "wb");
    if (f != NULL) {
        fwrite(text, 1, start, f);
        if (start > 0 && text[start - 1] != '\n')
            fputc('\n', f);
        if (!section)
            fprintf(f, "[%s]\n", app);
        fprintf(f, "%s=%s\n", key, value);
        fputs(text + end, f);
        ok = fclose(f) == 0;
    }
    free(text);
    free(path);
    return ok;
}
