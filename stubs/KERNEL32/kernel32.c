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

/* Is line the section name's header, or the key's line? */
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

int GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                             char *buf, int size, const char *file)
{
    char line[MAXLINE], found[MAXLINE];
    const char *value = def ? def : "";
    int in_section = 0;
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
    strncpy(buf, value, size - 1);
    buf[size - 1] = 0;
    return (int)strlen(buf);
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *str, const char *file)
{
    char **lines = NULL, line[MAXLINE];
    int count = 0, i, in_section = 0, section_end = -1, done = 0;
    FILE *f = open_ini(file, "r");
    if (f) {
        while (fgets(line, sizeof line, f)) {
            chomp(line);
            lines = realloc(lines, (count + 1) * sizeof *lines);
            lines[count++] = strdup(line);
        }
        fclose(f);
    }
    if (!(f = open_ini(file, "w")))
        return 0;
    for (i = 0; i < count; i++) {
        if (lines[i][0] == '[')
            in_section = is_section(lines[i], app);
        if (in_section)
            section_end = i;
        if (in_section && !done && key_value(lines[i], key)) {
            if (str)
                fprintf(f, "%s=%s\n", key, str);
            done = 1;
        } else
            fprintf(f, "%s\n", lines[i]);
        if (i == section_end && !done && str && (i + 1 == count || lines[i + 1][0] == '[')) {
            fprintf(f, "%s=%s\n", key, str);
            done = 1;
        }
        free(lines[i]);
    }
    if (!done && str)
        fprintf(f, "[%s]\n%s=%s\n", app, key, str);
    free(lines);
    fclose(f);
    return 1;
}
