/* Stand-in for the Windows API functions that the program declares from User32, kernel32 and
   shell32, which Linux has not. It is built into libwinapi.so, which the exe's config maps to
   those three libraries with Mono's dllmap. Paths may be given with "\", read here as "/". */
#include <ctype.h>
#include <spawn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>

extern char **environ;

static char *unix_path(const char *path)
{
    char *copy = strdup(path ? path : "");
    for (char *c = copy; *c; c++)
        if (*c == '\\')
            *c = '/';
    return copy;
}

static char *trim(char *s)
{
    while (isspace((unsigned char)*s))
        s++;
    char *end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1]))
        *--end = 0;
    return s;
}

/* Reads a line's section name into name and returns 1 for a "[section]" line. */
static int section_line(const char *line, char *name, size_t size)
{
    snprintf(name, size, "%s", line);
    char *s = trim(name), *end = strchr(s, ']');
    if (*s != '[' || !end)
        return 0;
    *end = 0;
    memmove(name, trim(s + 1), strlen(trim(s + 1)) + 1);
    return 1;
}

/* Returns the value of a "key=value" line whose key is key, without case, or NULL. */
static char *key_value(char *line, const char *key)
{
    char *s = trim(line), *eq = strchr(s, '=');
    if (*s == ';' || !eq)
        return NULL;
    *eq = 0;
    return strcasecmp(trim(s), key) == 0 ? trim(eq + 1) : NULL;
}

/* Copies the value of key in section of file into out and returns 1; 0 where there is none. */
static int profile_read(const char *section, const char *key, const char *file, char *out, size_t size)
{
    char *path = unix_path(file), line[4096], name[4096], *value = NULL;
    FILE *f = fopen(path, "r");
    free(path);
    if (!f)
        return 0;
    int in = 0;
    while (!value && fgets(line, sizeof line, f)) {
        if (section_line(line, name, sizeof name))
            in = strcasecmp(name, section) == 0;
        else if (in)
            value = key_value(line, key);
    }
    fclose(f);
    if (value)
        snprintf(out, size, "%s", value);
    return value != NULL;
}

/* A window of a class is there while an environment variable of that name is set. */
int FindWindowA(const char *class_name, const char *window_name)
{
    const char *value = class_name ? getenv(class_name) : NULL;
    return value && *value ? 1 : 0;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def, char *buffer, int size, const char *file)
{
    if (size <= 0)
        return 0;
    if (!section || !key || !profile_read(section, key, file, buffer, size))
        snprintf(buffer, size, "%s", def ? def : "");
    return (int)strlen(buffer);
}

int GetPrivateProfileIntA(const char *section, const char *key, int def, const char *file)
{
    char value[4096];
    if (!section || !key || !profile_read(section, key, file, value, sizeof value))
        return def;
    return atoi(value);
}

/* Sets key in section, making the file, the section and the key where they are missing. */
int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    if (!section || !key)
        return 0;
    char *path = unix_path(file), *text = NULL, line[4096], name[4096];
    size_t length = 0;
    FILE *f = fopen(path, "r");
    if (f) {
        fseek(f, 0, SEEK_END);
        length = ftell(f);
        rewind(f);
        text = calloc(length + 1, 1);
        length = fread(text, 1, length, f);
        fclose(f);
    }
    FILE *out = fopen(path, "w");
    free(path);
    if (!out) {
        free(text);
        return 0;
    }
    int in = 0, done = 0;
    for (char *start = text; start && *start;) {
        char *next = strchr(start, '\n');
        next = next ? next + 1 : start + strlen(start);
        snprintf(line, sizeof line, "%.*s", (int)(next - start), start);
        if (section_line(line, name, sizeof name)) {
            if (in && !done)
                done = fprintf(out, "%s=%s\n", key, value ? value : "");
            in = strcasecmp(name, section) == 0;
        } else if (in && !done && key_value(line, key)) {
            done = fprintf(out, "%s=%s\n", key, value ? value : "");
            start = next;
            continue;
        }
        fwrite(start, 1, next - start, out);
        start = next;
    }
    if (!done) {
        if (length > 0 && text[length - 1] != '\n')
            fputc('\n', out);
        if (!in)
            fprintf(out, "[%s]\n", section);
        fprintf(out, "%s=%s\n", key, value ? value : "");
    }
    fclose(out);
    free(text);
    return 1;
}

/* $WINDIR, and its length; 0 where it is not set. */
int GetWindowsDirectoryA(char *buffer, int size)
{
    const char *windir = getenv("WINDIR");
    if (!windir || size <= 0)
        return 0;
    snprintf(buffer, size, "%s", windir);
    return (int)strlen(buffer);
}

/* Opens the file with the program the desktop associates with it (xdg-open): 2 where the file
   is missing, 31 (no association) where xdg-open can't be started, else a value above 32. */
int ShellExecuteA(int hwnd, const char *operation, const char *file, const char *parameters, const char *directory, int show)
{
    char *path = unix_path(file);
    if (access(path, F_OK) != 0) {
        free(path);
        return 2;
    }
    pid_t pid;
    char *argv[] = {"xdg-open", path, NULL};
    int result = posix_spawnp(&pid, "xdg-open", NULL, NULL, argv, environ);
    free(path);
    return result == 0 ? 42 : 31;
}
