/* Stand-in for kernel32's GetPrivateProfileString off Windows, built into libkernel32.so so that
   the project's Declare runs unchanged under Mono. It reads the real ini file. A path beginning
   with c:\ or C:\ maps into the folder named by DRIVE_C, backslashes becoming slashes, and each
   part is matched without regard to case, as on drive C:. */
#include <ctype.h>
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>

static void map_path(const char *path, char *out, size_t size)
{
    const char *drive = getenv("DRIVE_C");
    if (!(tolower((unsigned char)path[0]) == 'c' && path[1] == ':' && path[2] == '\\') || !drive) {
        snprintf(out, size, "%s", path);
        return;
    }
    char rest[4096];
    snprintf(out, size, "%s", drive);
    snprintf(rest, sizeof rest, "%s", path + 3);
    for (char *part = strtok(rest, "\\"); part; part = strtok(NULL, "\\")) {
        size_t len = strlen(out);
        snprintf(out + len, size - len, "/%s", part);
        if (access(out, F_OK) == 0)
            continue;
        out[len] = '\0';
        DIR *dir = opendir(out);
        struct dirent *entry;
        while (dir && (entry = readdir(dir)) && strcasecmp(entry->d_name, part) != 0)
            ;
        snprintf(out + len, size - len, "/%s", dir && entry ? entry->d_name : part);
        if (dir)
            closedir(dir);
    }
}

static char *trim(char *text)
{
    while (isspace((unsigned char)*text))
        text++;
    char *end = text + strlen(text);
    while (end > text && isspace((unsigned char)end[-1]))
        *--end = '\0';
    return text;
}

unsigned int GetPrivateProfileString(const char *section, const char *key, const char *fallback,
                                     char *buffer, unsigned int size, const char *file)
{
    char path[4096], line[4096];
    const char *value = fallback ? fallback : "";
    int in_section = 0;
    map_path(file, path, sizeof path);
    FILE *ini = fopen(path, "r");
    while (ini && fgets(line, sizeof line, ini)) {
        char *text = trim(line), *equals = strchr(text, '=');
        if (*text == '[') {
            char *close = strchr(text, ']');
            if (close)
                *close = '\0';
            in_section = strcasecmp(trim(text + 1), section) == 0;
        } else if (in_section && equals) {
            *equals = '\0';
            if (strcasecmp(trim(text), key) == 0) {
                value = trim(equals + 1);
                break;
            }
        }
    }
    if (ini)
        fclose(ini);
    if (size == 0)
        return 0;
    size_t length = strlen(value);
    if (length > size - 1)
        length = size - 1;
    memmove(buffer, value, length);
    buffer[length] = '\0';
    return (unsigned int)length;
}
