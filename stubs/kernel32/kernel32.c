/*
 * Stand-in for kernel32 (the Windows API), which does not exist on Linux.
 * Mono maps "kernel32.dll" here through the dllmap in each assembly's .config.
 * It gives the calls the suite declares:
 *  - GetPrivateProfileString / WritePrivateProfileString: real INI file reading and writing
 *    (sections and keys without regard to case, default, buffer size and returned count as
 *    Windows documents them);
 *  - VerSetConditionMask / VerifyVersionInfo: answered as a machine without Terminal Services.
 * Strings arrive as 8-bit text (Mono marshals Auto strings as ANSI/UTF-8 on Linux).
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

typedef struct { char *text; } line_t;

static char *path_of(const char *file)
{
    char *p = strdup(file), *c;
    FILE *f = fopen(p, "r");
    if (f) { fclose(f); return p; }
    for (c = p; *c; c++) if (*c == '\\') *c = '/';
    return p;
}

static int read_lines(const char *path, line_t **lines)
{
    FILE *f = fopen(path, "r");
    char buf[4096];
    int n = 0, cap = 16;
    *lines = malloc(cap * sizeof(line_t));
    if (!f) return 0;
    while (fgets(buf, sizeof buf, f)) {
        size_t l = strlen(buf);
        while (l && (buf[l - 1] == '\n' || buf[l - 1] == '\r')) buf[--l] = 0;
        if (n == cap) *lines = realloc(*lines, (cap *= 2) * sizeof(line_t));
        (*lines)[n++].text = strdup(buf);
    }
    fclose(f);
    return n;
}

static void free_lines(line_t *lines, int n)
{
    int i;
    for (i = 0; i < n; i++) free(lines[i].text);
    free(lines);
}

/* trims blanks in place and returns the start */
static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* section name of a "[name]" line copied into out, or 0 */
static int section_of(const char *line, char *out, size_t size)
{
    char tmp[4096], *s, *e;
    strncpy(tmp, line, sizeof tmp - 1); tmp[sizeof tmp - 1] = 0;
    s = trim(tmp);
    if (*s != '[' || !(e = strchr(s, ']'))) return 0;
    *e = 0;
    strncpy(out, trim(s + 1), size - 1); out[size - 1] = 0;
    return 1;
}

/* key of a "key=value" line copied into key, value pointer into line, or 0 */
static int entry_of(const char *line, char *key, size_t size, const char **value)
{
    char tmp[4096], *eq;
    const char *s = line;
    while (isspace((unsigned char)*s)) s++;
    if (*s == ';' || *s == '[' || !(eq = strchr(s, '='))) return 0;
    strncpy(tmp, s, eq - s); tmp[eq - s] = 0;
    strncpy(key, trim(tmp), size - 1); key[size - 1] = 0;
    *value = eq + 1;
    return 1;
}

/* copies a list of null-terminated strings, double-null ended, as Windows does */
static int copy_list(char **items, int n, char *out, int size)
{
    int pos = 0, i;
    if (size < 2) { if (size == 1) out[0] = 0; return 0; }
    for (i = 0; i < n; i++) {
        int l = (int)strlen(items[i]);
        if (pos + l + 1 > size - 1) {
            int fit = size - 2 - pos;
            if (fit > 0) { memcpy(out + pos, items[i], fit); pos += fit; }
            out[pos] = 0; out[pos + 1] = 0;
            return size - 2;
        }
        memcpy(out + pos, items[i], l + 1);
        pos += l + 1;
    }
    out[pos] = 0;
    return pos;
}

static int copy_value(const char *value, char *out, int size)
{
    int l = (int)strlen(value);
    if (size <= 0) return 0;
    if (l > size - 1) l = size - 1;
    memcpy(out, value, l);
    out[l] = 0;
    return l;
}

int GetPrivateProfileString(const char *app, const char *key, const char *def,
                            char *out, int size, const char *file)
{
    char *path = path_of(file ? file : "win.ini");
    line_t *lines;
    int n = read_lines(path, &lines), i, in = 0, found = 0, count = 0, result;
    char sec[1024], k[1024], defbuf[4096], val[4096];
    char **items = malloc((n + 1) * sizeof(char *));
    const char *v;
    free(path);
    for (i = 0; i < n; i++) {
        if (section_of(lines[i].text, sec, sizeof sec)) {
            in = app && strcasecmp(sec, app) == 0;
            if (!app) items[count++] = strdup(sec);
            continue;
        }
        if (!app || !in || !entry_of(lines[i].text, k, sizeof k, &v)) continue;
        if (!key) { items[count++] = strdup(k); continue; }
        if (strcasecmp(k, key) == 0) {
            size_t l;
            strncpy(val, v, sizeof val - 1); val[sizeof val - 1] = 0;
            v = trim(val);
            l = strlen(v);
            if (l >= 2 && (v[0] == '"' || v[0] == '\'') && v[l - 1] == v[0]) {
                val[(v - val) + l - 1] = 0; v++;
            }
            found = 1;
            break;
        }
    }
    if (!app || !key) {
        result = copy_list(items, count, out, size);
    } else if (found) {
        result = copy_value(v, out, size);
    } else {
        strncpy(defbuf, def ? def : "", sizeof defbuf - 1); defbuf[sizeof defbuf - 1] = 0;
        { size_t l = strlen(defbuf); while (l && defbuf[l - 1] == ' ') defbuf[--l] = 0; }
        result = copy_value(defbuf, out, size);
    }
    for (i = 0; i < count; i++) free(items[i]);
    free(items);
    free_lines(lines, n);
    return result;
}

int WritePrivateProfileString(const char *app, const char *key, const char *value, const char *file)
{
    char *path;
    line_t *lines;
    int n, i, in = 0, done = 0, sec_found = 0;
    char sec[1024], k[1024];
    const char *v;
    FILE *f;
    if (!app || !file) return 0;
    path = path_of(file);
    n = read_lines(path, &lines);
    f = fopen(path, "w");
    free(path);
    if (!f) { free_lines(lines, n); return 0; }
    for (i = 0; i < n; i++) {
        if (section_of(lines[i].text, sec, sizeof sec)) {
            if (in && !done && key && value) { fprintf(f, "%s=%s\n", key, value); done = 1; }
            in = strcasecmp(sec, app) == 0;
            if (in) sec_found = 1;
            if (in && !key) continue;             /* whole section deleted */
        } else if (in) {
            if (!key) continue;
            if (entry_of(lines[i].text, k, sizeof k, &v) && strcasecmp(k, key) == 0) {
                if (value && !done) fprintf(f, "%s=%s\n", k, value);
                done = 1;
                continue;
            }
        }
        fprintf(f, "%s\n", lines[i].text);
    }
    if (key && value && !done) {
        if (!sec_found) fprintf(f, "[%s]\n", app);
        fprintf(f, "%s=%s\n", key, value);
    }
    fclose(f);
    free_lines(lines, n);
    return 1;
}

/* Version helper calls: this machine has no Terminal Services suite. */
unsigned long long VerSetConditionMask(unsigned long long mask, unsigned int type, unsigned char cond)
{
    int bit;
    for (bit = 0; bit < 8; bit++)
        if (type & (1u << bit)) mask |= (unsigned long long)(cond & 7) << (bit * 3);
    return mask;
}

int VerifyVersionInfo(void *info, unsigned int type, unsigned long long mask)
{
    (void)info; (void)type; (void)mask;
    return 0;
}

int VerifyVersionInfoW(void *info, unsigned int type, unsigned long long mask)
{
    return VerifyVersionInfo(info, type, mask);
}
