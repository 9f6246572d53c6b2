/* Stand-in for kernel32's GetPrivateProfileStringA and WritePrivateProfileStringA, which Mono
 * cannot find off Windows: they read and write a real INI file. Backslashes in the path are taken
 * as folder separators. Built to libkernel32.so, the name Mono looks up for "kernel32". */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *unix_path(const char *p)
{
    char *s = strdup(p ? p : ""), *c;
    for (c = s; *c; c++)
        if (*c == '\\')
            *c = '/';
    return s;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s))
        s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1]))
        *--e = 0;
    return s;
}

/* Reads the file into lines; returns the count. */
static int read_lines(const char *path, char ***lines)
{
    FILE *f = fopen(path, "r");
    char buf[4096];
    int n = 0, cap = 16;
    *lines = malloc(cap * sizeof(char *));
    if (!f)
        return 0;
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        if (n == cap)
            *lines = realloc(*lines, (cap *= 2) * sizeof(char *));
        (*lines)[n++] = strdup(buf);
    }
    fclose(f);
    return n;
}

/* 1 when the line is the header of section app. */
static int is_section(const char *line, const char *app)
{
    char buf[4096], *t, *e;
    snprintf(buf, sizeof buf, "%s", line);
    t = trim(buf);
    if (*t != '[' || !(e = strchr(t, ']')))
        return 0;
    *e = 0;
    return strcasecmp(trim(t + 1), app) == 0;
}

/* The value of key when the line is "key=value", else NULL (to be freed). */
static char *key_value(const char *line, const char *key)
{
    char buf[4096], *eq;
    snprintf(buf, sizeof buf, "%s", line);
    if (*trim(buf) == '[' || !(eq = strchr(buf, '=')))
        return NULL;
    *eq = 0;
    return strcasecmp(trim(buf), key) == 0 ? strdup(trim(eq + 1)) : NULL;
}

/* 1 when the line holds more than white space. */
static int has_text(const char *line)
{
    while (isspace((unsigned char)*line))
        line++;
    return *line != 0;
}

static int is_header(const char *line)
{
    while (isspace((unsigned char)*line))
        line++;
    return *line == '[';
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *ret, int size, const char *file)
{
    char **lines, *path = unix_path(file), *found = NULL;
    int n = read_lines(path, &lines), i, in = 0, len;
    for (i = 0; i < n && app && key && !found; i++) {
        if (is_header(lines[i]))
            in = is_section(lines[i], app);
        else if (in)
            found = key_value(lines[i], key);
    }
    if (size <= 0)
        return 0;
    snprintf(ret, size, "%s", found ? found : (def ? def : ""));
    len = strlen(ret);
    for (i = 0; i < n; i++)
        free(lines[i]);
    free(lines);
    free(found);
    free(path);
    return len;
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{
    char **lines, *path = unix_path(file), *v;
    int n = read_lines(path, &lines), i, in = 0, sec = -1, last = -1, at = -1;
    FILE *f;
    if (!app) {
        free(path);
        return 0;
    }
    for (i = 0; i < n; i++) {
        if (is_header(lines[i])) {
            in = is_section(lines[i], app);
            if (in)
                sec = last = i;
        } else if (in) {
            if (has_text(lines[i]))
                last = i;
            if (key && (v = key_value(lines[i], key))) {
                at = i;
                free(v);
            }
        }
    }
    f = fopen(path, "w");
    if (!f) {
        free(path);
        return 0;
    }
    for (i = 0; i < n; i++) {
        in = sec >= 0 && i >= sec && (i == sec || !is_header(lines[i])) && i <= last;
        if (!key && in)
            continue;
        if (i == at) {
            if (value)
                fprintf(f, "%s=%s\n", key, value);
        } else
            fprintf(f, "%s\n", lines[i]);
        if (i == last && at < 0 && key && value)
            fprintf(f, "%s=%s\n", key, value);
        free(lines[i]);
    }
    if (sec < 0 && key && value)
        fprintf(f, "[%s]\n%s=%s\n", app, key, value);
    fclose(f);
    free(lines);
    free(path);
    return 1;
}
