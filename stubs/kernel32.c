/* Stand-in for kernel32.dll, which machines without Windows lack: only the members that
 * syroraSetup declares (INIDatei in both parts, CustomMessageBoxAPI). Built as libkernel32.so,
 * which Mono loads for Lib "kernel32". The INI functions do the file work as Windows does it:
 * section and key names match regardless of case, and "\" in a file name is a separator. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <unistd.h>
#include <sys/syscall.h>

typedef struct { char **line; int n; } ini_t;

static char *unix_path(const char *file)
{
    char *path = strdup(file), *c;
    for (c = path; *c; c++)
        if (*c == '\\') *c = '/';
    return path;
}

static void load(const char *path, ini_t *ini)
{
    FILE *f = fopen(path, "r");
    char *buf = NULL;
    size_t cap = 0;
    ini->line = NULL;
    ini->n = 0;
    if (f == NULL) return;
    while (getline(&buf, &cap, f) >= 0) {
        buf[strcspn(buf, "\r\n")] = 0;
        ini->line = realloc(ini->line, (ini->n + 1) * sizeof(char *));
        ini->line[ini->n++] = strdup(buf);
    }
    free(buf);
    fclose(f);
}

static int save(const char *path, ini_t *ini)
{
    FILE *f = fopen(path, "w");
    int i;
    if (f == NULL) return 0;
    for (i = 0; i < ini->n; i++) fprintf(f, "%s\r\n", ini->line[i]);
    return fclose(f) == 0;
}

static void release(ini_t *ini)
{
    while (ini->n > 0) free(ini->line[--ini->n]);
    free(ini->line);
}

/* True when s (n bytes) is name, ignoring surrounding blanks and case. */
static int same_name(const char *s, size_t n, const char *name)
{
    while (n > 0 && isspace((unsigned char)*s)) s++, n--;
    while (n > 0 && isspace((unsigned char)s[n - 1])) n--;
    return n == strlen(name) && strncasecmp(s, name, n) == 0;
}

static int is_section(const char *line)
{
    while (isspace((unsigned char)*line)) line++;
    return *line == '[';
}

static int find_section(ini_t *ini, const char *section)
{
    int i;
    for (i = 0; i < ini->n; i++) {
        char *open = strchr(ini->line[i], '['), *close = strchr(ini->line[i], ']');
        if (is_section(ini->line[i]) && close != NULL && same_name(open + 1, close - open - 1, section))
            return i;
    }
    return -1;
}

static int section_end(ini_t *ini, int s)
{
    while (++s < ini->n && !is_section(ini->line[s]));
    return s;
}

static int find_key(ini_t *ini, int s, const char *key)
{
    int i, end = section_end(ini, s);
    for (i = s + 1; i < end; i++) {
        char *eq = strchr(ini->line[i], '=');
        if (eq != NULL && same_name(ini->line[i], eq - ini->line[i], key))
            return i;
    }
    return -1;
}

static void remove_lines(ini_t *ini, int from, int to)
{
    int i;
    for (i = from; i < to; i++) free(ini->line[i]);
    memmove(ini->line + from, ini->line + to, (ini->n - to) * sizeof(char *));
    ini->n -= to - from;
}

static void insert_line(ini_t *ini, int at, char *text)
{
    ini->line = realloc(ini->line, (ini->n + 1) * sizeof(char *));
    memmove(ini->line + at + 1, ini->line + at, (ini->n - at) * sizeof(char *));
    ini->line[at] = text;
    ini->n++;
}

/* A NULL value deletes the key, a NULL key the whole section. Returns nonzero on success. */
int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    char *path = unix_path(file), *text;
    ini_t ini;
    int s, k, ok = 1;
    load(path, &ini);
    s = find_section(&ini, section);
    k = (s < 0 || key == NULL) ? -1 : find_key(&ini, s, key);
    if (key == NULL) {
        if (s >= 0) remove_lines(&ini, s, section_end(&ini, s));
        ok = s < 0 || save(path, &ini);
    } else if (value == NULL) {
        if (k >= 0) remove_lines(&ini, k, k + 1);
        ok = k < 0 || save(path, &ini);
    } else {
        if (asprintf(&text, "%s=%s", key, value) < 0) text = NULL;
        if (k >= 0) {
            free(ini.line[k]);
            ini.line[k] = text;
        } else if (s >= 0) {
            /* A new key goes after the last line of its section that is not blank. */
            for (k = section_end(&ini, s); k > s + 1 && ini.line[k - 1][strspn(ini.line[k - 1], " \t")] == 0; k--);
            insert_line(&ini, k, text);
        } else {
            char *header;
            if (asprintf(&header, "[%s]", section) < 0) header = NULL;
            insert_line(&ini, ini.n, header);
            insert_line(&ini, ini.n, text);
        }
        ok = save(path, &ini);
    }
    release(&ini);
    free(path);
    return ok;
}

/* Copies the value, or the default when the key is missing, cut to size - 1 bytes at a whole
 * character. Returns the copied length in characters, as the caller's string counts it. */
int GetPrivateProfileStringA(const char *section, const char *key, const char *def, char *buffer, int size, const char *file)
{
    char *path = unix_path(file);
    const char *value = def == NULL ? "" : def;
    size_t n, i;
    int s, k = -1, chars = 0;
    ini_t ini;
    if (size <= 0) return 0;
    load(path, &ini);
    s = find_section(&ini, section);
    if (s >= 0) k = find_key(&ini, s, key);
    if (k >= 0) {
        value = strchr(ini.line[k], '=') + 1;
        while (isspace((unsigned char)*value)) value++;
    }
    n = strlen(value);
    while (n > 0 && isspace((unsigned char)value[n - 1])) n--;
    if (n > (size_t)size - 1) {
        n = size - 1;
        while (n > 0 && ((unsigned char)value[n] & 0xC0) == 0x80) n--;
    }
    memcpy(buffer, value, n);
    buffer[n] = 0;
    for (i = 0; i < n; i++)
        if (((unsigned char)buffer[i] & 0xC0) != 0x80) chars++;
    release(&ini);
    free(path);
    return chars;
}

/* A DWORD, declared As Integer. */
unsigned int GetCurrentThreadId(void)
{
    return syscall(SYS_gettid);
}
