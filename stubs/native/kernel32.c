/* Stand-in for the two INI functions of Windows' kernel32 that clsApplicationSetting declares
 * (GetPrivateProfileStringW, WritePrivateProfileStringW), which can't be had here. It does the
 * real work on the INI file named in the call, backslashes taken as separators. Mono hands every
 * Declare'd string over as a UTF-8 char* buffer and copies the buffer back afterwards. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <sys/stat.h>

#define MAXLINES 4096

typedef struct { int n; char *line[MAXLINES]; } ini_t;

static char *unix_path(const char *p)
{
    char *s = strdup(p), *c;
    for (c = s; *c; c++) if (*c == '\\') *c = '/';
    return s;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

static void load(const char *path, ini_t *ini)
{
    char buf[4096];
    FILE *f = fopen(path, "r");
    ini->n = 0;
    if (!f) return;
    while (ini->n < MAXLINES && fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        ini->line[ini->n++] = strdup(buf);
    }
    fclose(f);
}

static void release(ini_t *ini)
{
    int i;
    for (i = 0; i < ini->n; i++) free(ini->line[i]);
}

/* The section's name when the line is a [header], else NULL; the result is the caller's. */
static char *header(const char *line)
{
    char *s = trim(strdup(line)), *copy = s, *e;
    if (*s == '[' && (e = strchr(s, ']')) != NULL) {
        *e = 0;
        s = strdup(trim(s + 1));
        free(copy);
        return s;
    }
    free(copy);
    return NULL;
}

/* Splits key=value; the key and value point into the caller's copy. */
static int keyval(char *copy, char **key, char **val)
{
    char *eq = strchr(copy, '=');
    if (!eq || *trim(copy) == ';') return 0;
    *eq = 0;
    *key = trim(copy);
    *val = trim(eq + 1);
    return 1;
}

/* Lines [start, end) of the section, start at its header; -1 when it isn't there. */
static int find_section(ini_t *ini, const char *section, int *end)
{
    int i, start = -1;
    for (i = 0; i < ini->n; i++) {
        char *h = header(ini->line[i]);
        if (!h) continue;
        if (start >= 0) { free(h); break; }
        if (strcasecmp(h, section) == 0) start = i;
        free(h);
    }
    *end = i;
    return start;
}

static int find_key(ini_t *ini, int start, int end, const char *key)
{
    int i, found = -1;
    for (i = start + 1; i < end && found < 0; i++) {
        char *copy = strdup(ini->line[i]), *k, *v;
        if (keyval(copy, &k, &v) && strcasecmp(k, key) == 0) found = i;
        free(copy);
    }
    return found;
}

/* Appends a NUL-terminated item to a list buffer, keeping room for the closing NUL. */
static void add_item(char *out, int size, int *len, const char *item)
{
    int n = strlen(item);
    if (*len + n + 2 > size) n = size - *len - 2;
    if (n < 0) return;
    memcpy(out + *len, item, n);
    *len += n;
    out[(*len)++] = 0;
    out[*len] = 0;
}

/* The count that the W function returns: UTF-16 units, while the buffer holds UTF-8 bytes. */
static int units(const char *s, int bytes)
{
    int i, n = 0;
    for (i = 0; i < bytes; i++) {
        unsigned char c = s[i];
        if ((c & 0xC0) != 0x80) n += c >= 0xF0 ? 2 : 1;
    }
    return n;
}

int GetPrivateProfileStringW(const char *section, const char *key, const char *def,
                             char *out, int size, const char *file)
{
    ini_t ini;
    char *path = unix_path(file);
    int i, start, end, len = 0;
    if (size <= 0) { free(path); return 0; }
    out[0] = 0;
    load(path, &ini);
    free(path);
    if (!section) {
        for (i = 0; i < ini.n; i++) {
            char *h = header(ini.line[i]);
            if (h) { add_item(out, size, &len, h); free(h); }
        }
    } else if ((start = find_section(&ini, section, &end)) >= 0 && !key) {
        for (i = start + 1; i < end; i++) {
            char *copy = strdup(ini.line[i]), *k, *v;
            if (keyval(copy, &k, &v)) add_item(out, size, &len, k);
            free(copy);
        }
    } else if (key) {
        const char *value = def ? def : "";
        char *copy = NULL, *k, *v;
        i = start >= 0 ? find_key(&ini, start, end, key) : -1;
        if (i >= 0) {
            copy = strdup(ini.line[i]);
            keyval(copy, &k, &v);
            value = v;
        }
        len = strlen(value);
        if (len > size - 1) len = size - 1;
        memcpy(out, value, len);
        out[len] = 0;
        free(copy);
    }
    release(&ini);
    return units(out, len);
}

static int save(const char *path, ini_t *ini)
{
    char *dir = strdup(path), *c;
    FILE *f;
    int i;
    for (c = dir + 1; *c; c++)
        if (*c == '/') { *c = 0; mkdir(dir, 0777); *c = '/'; }
    free(dir);
    if (!(f = fopen(path, "w"))) return 0;
    for (i = 0; i < ini->n; i++) fprintf(f, "%s\r\n", ini->line[i]);
    fclose(f);
    return 1;
}

static void remove_lines(ini_t *ini, int from, int to)
{
    int i;
    for (i = from; i < to; i++) free(ini->line[i]);
    memmove(ini->line + from, ini->line + to, (ini->n - to) * sizeof(char *));
    ini->n -= to - from;
}

static void insert_line(ini_t *ini, int at, char *line)
{
    if (ini->n >= MAXLINES) { free(line); return; }
    memmove(ini->line + at + 1, ini->line + at, (ini->n - at) * sizeof(char *));
    ini->line[at] = line;
    ini->n++;
}

int WritePrivateProfileStringW(const char *section, const char *key, const char *value,
                               const char *file)
{
    ini_t ini;
    char *path, *line;
    int start, end, i, ok;
    if (!section) return 0;
    path = unix_path(file);
    load(path, &ini);
    start = find_section(&ini, section, &end);
    if (!key) {
        if (start >= 0) remove_lines(&ini, start, end);
    } else if (!value) {
        if (start >= 0 && (i = find_key(&ini, start, end, key)) >= 0) remove_lines(&ini, i, i + 1);
    } else {
        line = malloc(strlen(key) + strlen(value) + 2);
        sprintf(line, "%s=%s", key, value);
        if (start < 0) {
            char *h = malloc(strlen(section) + 3);
            sprintf(h, "[%s]", section);
            insert_line(&ini, ini.n, h);
            insert_line(&ini, ini.n, line);
        } else if ((i = find_key(&ini, start, end, key)) >= 0) {
            free(ini.line[i]);
            ini.line[i] = line;
        } else {
            /* after the section's last non-blank line */
            for (i = end; i > start + 1 && *trim(ini.line[i - 1]) == 0; i--) ;
            insert_line(&ini, i, line);
        }
    }
    ok = save(path, &ini);
    release(&ini);
    free(path);
    return ok;
}
