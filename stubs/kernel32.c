/* Stand-in for the Windows kernel32 profile (ini file) functions that the form declares:
 * libkernel32.so, which Mono loads for "kernel32" and "kernel32.dll" from LD_LIBRARY_PATH.
 * Only the three functions the form calls, doing the real work on the file: "\" in a path is a
 * separator; strings are UTF-8, as Mono passes them, and counts returned for strings are in
 * characters. Sections and keys are matched without regard to ASCII case.
 * Mono hands each String of a VB Declare over as a writable copy and, on return, reads as many
 * bytes of it back as the String had characters, failing on a character cut in two: the strings
 * the form passes in are cut back to whole characters for that read. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define MAXLINES 8192
static char *lines[MAXLINES];
static int count;

static FILE *open_file(const char *file, const char *mode)
{
    char path[4096];
    snprintf(path, sizeof path, "%s", file);
    for (char *c = path; *c; c++)
        if (*c == '\\') *c = '/';
    return fopen(path, mode);
}

static void load(const char *file)
{
    char buf[4096];
    while (count > 0) free(lines[--count]);
    FILE *f = open_file(file, "r");
    if (!f) return;
    while (count < MAXLINES && fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        lines[count++] = strdup(buf);
    }
    fclose(f);
}

static void save(const char *file)
{
    FILE *f = open_file(file, "w");
    if (!f) return;
    for (int i = 0; i < count; i++) fprintf(f, "%s\r\n", lines[i]);
    fclose(f);
}

static int section_at(const char *app)
{
    size_t n = strlen(app);
    for (int i = 0; i < count; i++)
        if (lines[i][0] == '[' && strncasecmp(lines[i] + 1, app, n) == 0 && lines[i][n + 1] == ']') return i;
    return -1;
}

/* The first line after the section that is not in it. */
static int section_end(int s)
{
    int e = s + 1;
    while (e < count && lines[e][0] != '[') e++;
    return e;
}

static int key_at(int s, const char *key)
{
    size_t n = strlen(key);
    for (int i = s + 1; i < section_end(s); i++)
        if (strncasecmp(lines[i], key, n) == 0 && lines[i][n] == '=') return i;
    return -1;
}

static void remove_lines(int from, int to)
{
    for (int i = from; i < to; i++) free(lines[i]);
    memmove(lines + from, lines + to, (count - to) * sizeof *lines);
    count -= to - from;
}

static void insert_line(int at, char *line)
{
    if (count == MAXLINES) return;
    memmove(lines + at + 1, lines + at, (count - at) * sizeof *lines);
    lines[at] = line;
    count++;
}

static int characters(const char *s)
{
    int n = 0;
    for (; *s; s++)
        if ((*s & 0xC0) != 0x80) n++;
    return n;
}

/* The largest count of bytes, at most limit, that ends on a whole UTF-8 character. */
static int whole(const char *s, int limit)
{
    if ((int)strlen(s) <= limit) return strlen(s);
    while (limit > 0 && (s[limit] & 0xC0) == 0x80) limit--;
    return limit;
}

static void give_back(const char *s)
{
    if (!s) return;
    int n = characters(s), cut = whole(s, n);
    if (cut < n) memset((char *)s + cut, 0, n - cut);
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *out, int size, const char *file)
{
    const char *value = def ? def : "";
    int s, k;
    load(file);
    if (app && key && (s = section_at(app)) >= 0 && (k = key_at(s, key)) >= 0) value = strchr(lines[k], '=') + 1;
    int n = size > 0 ? whole(value, size - 1) : 0;
    if (size > 0) {
        memcpy(out, value, n);
        out[n] = 0;
    }
    n = size > 0 ? characters(out) : 0;
    give_back(app);
    give_back(key);
    give_back(def);
    give_back(file);
    return n;
}

/* Each name ended by a NUL, the list by a second; the count leaves out that second NUL. */
int GetPrivateProfileSectionNamesA(char *out, int size, const char *file)
{
    int n = 0;
    load(file);
    for (int i = 0; i < count; i++) {
        char *end = strchr(lines[i], ']');
        if (lines[i][0] != '[' || !end) continue;
        int len = end - lines[i] - 1;
        if (n + len + 2 > size) break;
        memcpy(out + n, lines[i] + 1, len);
        n += len;
        out[n++] = 0;
    }
    if (size > 0) out[n < size ? n : size - 1] = 0;
    give_back(file);
    return n;
}

/* A NULL key deletes the section, a NULL value the key; a NULL section only flushes, and
 * nothing is cached. */
int WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{
    if (!app) {
        give_back(file);
        return 1;
    }
    load(file);
    int s = section_at(app);
    if (!key) {
        if (s >= 0) remove_lines(s, section_end(s));
    } else {
        if (s < 0 && value) {
            char *header = malloc(strlen(app) + 3);
            sprintf(header, "[%s]", app);
            insert_line(count, header);
            s = count - 1;
        }
        int k = s >= 0 ? key_at(s, key) : -1;
        if (k >= 0) remove_lines(k, k + 1);
        if (value) {
            char *line = malloc(strlen(key) + strlen(value) + 2);
            sprintf(line, "%s=%s", key, value);
            insert_line(k >= 0 ? k : section_end(s), line);
        }
    }
    save(file);
    give_back(app);
    give_back(key);
    give_back(value);
    give_back(file);
    return 1;
}
