/*
 * Stand-in for the two profile (INI file) calls of Windows' kernel32 that the converter makes, built
 * as libkernel32.so beside FenbeRex.exe, where Mono finds it. It reads and writes INI files as
 * Windows does for these callers: section and key names match ignoring case, a missing file,
 * section or key gives the default, and a backslash in a path is a separator.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *unix_path(const char *path)
{
    char *p = strdup(path);
    for (char *c = p; *c; c++)
        if (*c == '\\')
            *c = '/';
    return p;
}

/* The whole file as text, or NULL when it cannot be read. */
static char *read_file(const char *path)
{
    char *p = unix_path(path);
    FILE *f = fopen(p, "rb");
    free(p);
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *text = malloc(size + 1);
    text[fread(text, 1, size, f)] = 0;
    fclose(f);
    return text;
}

/* The line from start to its end, trimmed, in out (at most size bytes). */
static void trimmed_line(const char *start, char *out, size_t size)
{
    while (*start == ' ' || *start == '\t')
        start++;
    size_t n = strcspn(start, "\r\n");
    while (n > 0 && isspace((unsigned char)start[n - 1]))
        n--;
    if (n >= size)
        n = size - 1;
    memcpy(out, start, n);
    out[n] = 0;
}

/*
 * Finds the key in the section. Returns the start of the key's line and sets *section_end to the
 * end of the section's last line, or returns NULL (with *section_end NULL when the section is
 * missing).
 */
static char *find_key(char *text, const char *section, const char *key, char **section_end)
{
    char line[1024];
    int in_section = 0;
    *section_end = NULL;
    for (char *p = text; *p; p += strcspn(p, "\n") + (p[strcspn(p, "\n")] ? 1 : 0)) {
        trimmed_line(p, line, sizeof line);
        if (line[0] == '[') {
            char *close = strchr(line, ']');
            if (close)
                *close = 0;
            in_section = strcasecmp(line + 1, section) == 0;
            if (in_section)
                *section_end = p + strcspn(p, "\n");
            continue;
        }
        if (!in_section || line[0] == 0 || line[0] == ';')
            continue;
        *section_end = p + strcspn(p, "\n");
        char *eq = strchr(line, '=');
        if (!eq)
            continue;
        *eq = 0;
        char name[1024];
        trimmed_line(line, name, sizeof name);
        if (strcasecmp(name, key) == 0)
            return p;
    }
    return NULL;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def, char *out, int size,
                            const char *file)
{
    if (size <= 0)
        return 0;
    char value[1024];
    snprintf(value, sizeof value, "%s", def ? def : "");
    char *text = read_file(file);
    char *section_end;
    char *line = text ? find_key(text, section, key, &section_end) : NULL;
    if (line)
        trimmed_line(strchr(line, '=') + 1, value, sizeof value);
    free(text);
    int n = (int)strlen(value);
    if (n > size - 1)
        n = size - 1;
    memcpy(out, value, n);
    out[n] = 0;
    return n;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    char *text = read_file(file);
    if (!text)
        text = strdup("");
    char *section_end;
    char *line = find_key(text, section, key, &section_end);
    char *p = unix_path(file);
    FILE *f = fopen(p, "wb");
    free(p);
    if (!f) {
        free(text);
        return 0;
    }
    if (line) {
        /* the key's line is replaced */
        fwrite(text, 1, line - text, f);
        fprintf(f, "%s=%s", key, value);
        fputs(line + strcspn(line, "\r\n"), f);
    } else if (section_end) {
        /* the key goes after the section's last line */
        fwrite(text, 1, section_end - text, f);
        fprintf(f, "\n%s=%s", key, value);
        fputs(section_end, f);
    } else {
        size_t n = strlen(text);
        fputs(text, f);
        fprintf(f, "%s[%s]\n%s=%s\n", n && text[n - 1] != '\n' ? "\n" : "", section, key, value);
    }
    fclose(f);
    free(text);
    return 1;
}
