/* Stand-in for the two profile functions of Windows' kernel32.dll that ClassINI declares: real INI
 * reading and writing on Linux, built into libkernel32.so beside each program that loads ClassINI.
 * Backslashes in the file path become slashes. Mono copies each string argument back after the call,
 * reading as many bytes as the string has characters, so the value written has its non-ASCII bytes
 * overwritten with '?' afterwards (ClassINI never reads it again). */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define MAX_LINES 4096
#define LINE_LEN 2048

static void unix_path(const char *file, char *out, size_t size)
{
    snprintf(out, size, "%s", file);
    for (char *p = out; *p; p++)
        if (*p == '\\') *p = '/';
}

static void trim(char *s)
{
    size_t n = strlen(s);
    while (n > 0 && isspace((unsigned char)s[n - 1])) s[--n] = '\0';
    size_t i = 0;
    while (isspace((unsigned char)s[i])) i++;
    memmove(s, s + i, strlen(s + i) + 1);
}

/* Reads the file's lines; returns their count (0 when the file does not exist). */
static int read_lines(const char *path, char lines[][LINE_LEN])
{
    FILE *f = fopen(path, "r");
    int n = 0;
    if (!f) return 0;
    while (n < MAX_LINES && fgets(lines[n], LINE_LEN, f)) {
        lines[n][strcspn(lines[n], "\r\n")] = '\0';
        n++;
    }
    fclose(f);
    return n;
}

static int is_section(const char *line, const char *section)
{
    char s[LINE_LEN];
    snprintf(s, sizeof s, "%s", line);
    trim(s);
    size_t n = strlen(s);
    if (n < 2 || s[0] != '[' || s[n - 1] != ']') return -1;
    s[n - 1] = '\0';
    return strcasecmp(s + 1, section) == 0;
}

/* The key of a "key=value" line, trimmed, into key; returns the value's start or NULL. */
static const char *split_key(const char *line, char *key)
{
    const char *eq = strchr(line, '=');
    if (!eq) return NULL;
    snprintf(key, LINE_LEN, "%.*s", (int)(eq - line), line);
    trim(key);
    return eq + 1;
}

long WritePrivateProfileStringA(const char *section, const char *key, char *value, const char *file)
{
    static char lines[MAX_LINES][LINE_LEN];
    char path[4096], k[LINE_LEN];
    unix_path(file, path, sizeof path);
    int n = read_lines(path, lines), in = 0, last = -1, done = 0;

    for (int i = 0; i < n && !done; i++) {
        int s = is_section(lines[i], section);
        if (s >= 0) { in = s; if (in) last = i; continue; }
        if (!in) continue;
        last = i;
        if (split_key(lines[i], k) && strcasecmp(k, key) == 0) {
            snprintf(lines[i], LINE_LEN, "%s=%s", key, value);
            done = 1;
        }
    }
    FILE *f = fopen(path, "w");
    if (!f) return 0;
    for (int i = 0; i < n; i++) {
        fprintf(f, "%s\n", lines[i]);
        if (!done && i == last) { fprintf(f, "%s=%s\n", key, value); done = 1; }
    }
    if (!done) fprintf(f, "[%s]\n%s=%s\n", section, key, value);
    fclose(f);

    for (char *p = value; *p; p++)
        if ((unsigned char)*p > 127) *p = '?';
    return 1;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def, char *ret, int size, const char *file)
{
    static char lines[MAX_LINES][LINE_LEN];
    char path[4096], k[LINE_LEN], v[LINE_LEN];
    const char *found = def ? def : "";
    unix_path(file, path, sizeof path);
    int n = read_lines(path, lines), in = 0;

    for (int i = 0; i < n; i++) {
        int s = is_section(lines[i], section);
        if (s >= 0) { in = s; continue; }
        const char *val = in ? split_key(lines[i], k) : NULL;
        if (val && strcasecmp(k, key) == 0) {
            snprintf(v, sizeof v, "%s", val);
            trim(v);
            found = v;
            break;
        }
    }
    if (size <= 0) return 0;
    snprintf(ret, size, "%s", found);
    return (int)strlen(ret);
}
