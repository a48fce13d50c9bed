/* Stand-in for KERNEL32.DLL's GetPrivateProfileStringA and WritePrivateProfileStringA, the only two
 * members braravik's Declare lines use. Mono loads it as libKERNEL32.so through the dllmap in the
 * program's App.config. Plain INI files: [section] lines and key=value lines; a '\' in a path is '/'. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define MAXLINE 4096

static FILE *open_ini(const char *file, const char *mode)
{
    char path[MAXLINE];
    size_t i;
    for (i = 0; file[i] && i < MAXLINE - 1; i++)
        path[i] = file[i] == '\\' ? '/' : file[i];
    path[i] = 0;
    return fopen(path, mode);
}

static void chomp(char *s)
{
    s[strcspn(s, "\r\n")] = 0;
}

static int is_section(const char *line, const char *name)
{
    size_t n = strlen(name);
    return line[0] == '[' && strncasecmp(line + 1, name, n) == 0 && line[n + 1] == ']';
}

static const char *key_value(const char *line, const char *key)
{
    size_t n = strlen(key);
    return strncasecmp(line, key, n) == 0 && line[n] == '=' ? line + n + 1 : NULL;
}

/* The length, at most n, of s's first whole UTF-8 characters. */
static size_t whole_chars(const char *s, size_t n)
{
    while (n > 0 && (s[n] & 0xC0) == 0x80)
        n--;
    return n;
}

/* Mono hands each string argument of the Declare lines back to the caller's variable, reading from its
 * buffer as many bytes as the string has characters: a multi-byte (UTF-8) value cut inside a character
 * there stops the call. So, once read, a buffer is made to end on a whole character within that length
 * (the variables are the callers' own copies). */
static void hand_back(const char *arg)
{
    const unsigned char *p;
    size_t n = 0, k;
    if (!arg)
        return;
    for (p = (const unsigned char *)arg; *p; p++)
        if ((*p & 0xC0) != 0x80)
            n += *p >= 0xF0 ? 2 : 1;
    k = whole_chars(arg, n);
    memset((char *)arg + k, ' ', n - k);
}

/* The value of key in section app, else def, cut to size - 1 bytes and NUL-padded. */
static int get_ini(const char *app, const char *key, const char *def, char *buf, int size, const char *file)
{
    char line[MAXLINE], found[MAXLINE];
    const char *value = def ? def : "";
    int in_section = 0;
    size_t n;
    FILE *f = open_ini(file, "r");
    if (f) {
        while (fgets(line, sizeof line, f)) {
            chomp(line);
            if (line[0] == '[')
                in_section = is_section(line, app);
            else if (in_section && key_value(line, key)) {
                strcpy(found, key_value(line, key));
                value = found;
                break;
            }
        }
        fclose(f);
    }
    if (size <= 0)
        return 0;
    n = strlen(value);
    if (n > (size_t)size - 1)
        n = whole_chars(value, size - 1);
    memcpy(buf, value, n);
    memset(buf + n, 0, size - n);
    return (int)n;
}

/* Sets key in section app to str (str NULL removes the key), making the file and section as needed. */
static int write_ini(const char *app, const char *key, const char *str, const char *file)
{
    char **lines = NULL, line[MAXLINE];
    int count = 0, i, in_section = 0, done = 0;
    FILE *f = open_ini(file, "r");
    if (f) {
        while (fgets(line, sizeof line, f)) {
            chomp(line);
            lines = realloc(lines, (count + 1) * sizeof *lines);
            lines[count++] = strdup(line);
        }
        fclose(f);
    }
    f = open_ini(file, "w");
    for (i = 0; i < count; i++) {
        if (lines[i][0] == '[')
            in_section = is_section(lines[i], app);
        if (f && in_section && !done && key_value(lines[i], key)) {
            if (str)
                fprintf(f, "%s=%s\n", key, str);
            done = 1;
        } else if (f)
            fprintf(f, "%s\n", lines[i]);
        /* the key is new: it goes at the end of its section */
        if (f && in_section && !done && str && (i + 1 == count || lines[i + 1][0] == '[')) {
            fprintf(f, "%s=%s\n", key, str);
            done = 1;
        }
        free(lines[i]);
    }
    free(lines);
    if (!f)
        return 0;
    if (!done && str)
        fprintf(f, "[%s]\n%s=%s\n", app, key, str);
    fclose(f);
    return 1;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                             char *buf, int size, const char *file)
{
    int n = get_ini(app, key, def, buf, size, file);
    hand_back(app);
    hand_back(key);
    hand_back(def);
    hand_back(file);
    return n;
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *str, const char *file)
{
    int ok = write_ini(app, key, str, file);
    hand_back(app);
    hand_back(key);
    hand_back(str);
    hand_back(file);
    return ok;
}
