/*
 * Stand-in for kernel32.dll on Linux: a small native library, libkernel32.so, that exports
 * GetPrivateProfileStringA only, the one kernel32 call these programs make (modINI.ReadINI).
 * Mono reaches it through the dllmap in each program's App.config.
 *
 * It reads the named INI file ("\" is taken as a path separator), matches section and key
 * without regard to case, trims blanks around the value, copies the default when the file,
 * the section or the key is missing, copies at most nSize - 1 characters ended with a nul,
 * and returns how many characters it copied.
 */
#include <ctype.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) end--;
    *end = '\0';
    return s;
}

static unsigned int copy_out(const char *value, char *out, unsigned int size)
{
    unsigned int n;
    if (out == NULL || size == 0) return 0;
    n = value ? (unsigned int)strlen(value) : 0;
    if (n > size - 1) n = size - 1;
    if (n > 0) memcpy(out, value, n);
    out[n] = '\0';
    return n;
}

unsigned int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                                      char *out, unsigned int size, const char *fileName)
{
    char path[4096], line[4096], *p, *eq;
    int inSection = 0;
    unsigned int n;
    FILE *f;

    if (fileName == NULL || section == NULL || key == NULL) return copy_out(def, out, size);
    snprintf(path, sizeof path, "%s", fileName);
    for (p = path; *p; p++) if (*p == '\\') *p = '/';

    f = fopen(path, "r");
    if (f == NULL) return copy_out(def, out, size);

    while (fgets(line, sizeof line, f)) {
        p = trim(line);
        if (*p == '[') {
            char *close = strchr(p, ']');
            if (close) *close = '\0';
            inSection = strcasecmp(trim(p + 1), section) == 0;
        } else if (inSection && (eq = strchr(p, '=')) != NULL) {
            *eq = '\0';
            if (strcasecmp(trim(p), key) == 0) {
                n = copy_out(trim(eq + 1), out, size);
                fclose(f);
                return n;
            }
        }
    }
    fclose(f);
    return copy_out(def, out, size);
}
