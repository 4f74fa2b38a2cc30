/* Stand-in for Windows' kernel32, which Mono on Linux lacks: only GetPrivateProfileStringA,
   the one function of it that the program calls. Built by src/part.vbproj into libkernel32.so
   beside part.exe, where Mono looks for "kernel32". */
#include <stdio.h>
#include <string.h>

static void trim(char *s)
{
    char *p = s, *e;
    while (*p == ' ' || *p == '\t') p++;
    memmove(s, p, strlen(p) + 1);
    e = s + strlen(s);
    while (e > s && (e[-1] == ' ' || e[-1] == '\t' || e[-1] == '\r' || e[-1] == '\n')) *--e = 0;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *buf, int size, const char *file)
{
    char path[4096], line[4096], *eq;
    const char *value = def ? def : "";
    int in_section = 0, n;
    FILE *f;

    snprintf(path, sizeof path, "%s", file);
    for (char *p = path; *p; p++)
        if (*p == '\\') *p = '/';
    f = fopen(path, "r");
    while (f && fgets(line, sizeof line, f)) {
        trim(line);
        if (line[0] == '[') {
            char *close = strchr(line, ']');
            if (close) *close = 0;
            in_section = strcasecmp(line + 1, section) == 0;
        } else if (in_section && (eq = strchr(line, '='))) {
            *eq = 0;
            trim(line);
            if (strcasecmp(line, key) == 0) {
                trim(eq + 1);
                value = eq + 1;
                break;
            }
        }
    }
    if (f) fclose(f);
    if (size <= 0) return 0;
    n = (int)strlen(value);
    if (n > size - 1) n = size - 1;
    memmove(buf, value, n);
    /* NUL-terminated, and the rest cleared too: Mono reads the whole buffer back as UTF-8,
       where a stale half of an earlier value would be an illegal sequence. */
    memset(buf + n, 0, size - n);
    return n;
}
