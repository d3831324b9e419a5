/*
 * Stand-in for the two kernel32 functions that the project declares from the Windows DLL.
 * Mono loads it as libkernel32.so from beside the assemblies when the code calls "kernel32".
 */
#include <ctype.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>

static int copy_out(const char *value, char *buffer, int size)
{
    int length;

    if (size <= 0)
        return 0;
    length = (int)strlen(value);
    if (length > size - 1)
        length = size - 1;
    memcpy(buffer, value, length);
    buffer[length] = '\0';
    return length;
}

static char *trim(char *text)
{
    char *end;

    while (isspace((unsigned char)*text))
        text++;
    end = text + strlen(text);
    while (end > text && isspace((unsigned char)end[-1]))
        *--end = '\0';
    return text;
}

/* Reads key of section from the INI file; the default when the file, section or key is missing. */
int GetPrivateProfileStringA(const char *section, const char *key, const char *defaultValue,
                             char *buffer, int size, const char *fileName)
{
    char path[4096], line[4096];
    char *text, *equals, *p;
    int inSection = 0, result = -1;
    FILE *file;

    snprintf(path, sizeof path, "%s", fileName);
    /* The path arrives with backslashes: they separate folders. */
    for (p = path; *p; p++)
        if (*p == '\\')
            *p = '/';

    file = fopen(path, "r");
    if (file != NULL) {
        while (result < 0 && fgets(line, sizeof line, file) != NULL) {
            text = trim(line);
            if (*text == '[') {
                p = strchr(text, ']');
                if (p != NULL)
                    *p = '\0';
                inSection = strcasecmp(trim(text + 1), section) == 0;
            } else if (inSection && (equals = strchr(text, '=')) != NULL) {
                *equals = '\0';
                if (strcasecmp(trim(text), key) == 0)
                    result = copy_out(trim(equals + 1), buffer, size);
            }
        }
        fclose(file);
    }
    if (result < 0)
        result = copy_out(defaultValue != NULL ? defaultValue : "", buffer, size);
    return result;
}

/* Gives the running program's path. */
int GetModuleFileNameA(int module, char *buffer, int size)
{
    ssize_t length;

    if (size <= 0)
        return 0;
    length = readlink("/proc/self/exe", buffer, size - 1);
    if (length < 0)
        return 0;
    buffer[length] = '\0';
    return (int)length;
}
