/* Stand-in for kernel32.dll, which Linux lacks: the two ini-file functions that FrmWinP declares,
   GetPrivateProfileStringA and WritePrivateProfileStringA. The build makes it libkernel32.so beside
   WinPrint.exe, where Mono finds it for the Declare statements. It works on the ini file as Windows
   does for these callers: section and key names match without regard to case, spaces around names
   and values are dropped, "\" in a path is a separator, and written lines end in CRLF. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* The file name with "\" turned into "/"; the caller frees it. */
static char *unix_path(const char *file)
{
    char *path = strdup(file), *p;
    for (p = path; *p; p++)
        if (*p == '\\')
            *p = '/';
    return path;
}

/* The whole file and its length; an empty text when it can't be read. The caller frees it. */
static char *read_file(const char *path, long *len)
{
    FILE *f = fopen(path, "rb");
    char *data;
    *len = 0;
    if (!f)
        return calloc(1, 1);
    fseek(f, 0, SEEK_END);
    *len = ftell(f);
    rewind(f);
    data = malloc(*len + 1);
    *len = fread(data, 1, *len, f);
    fclose(f);
    return data;
}

static void trim(const char *d, long *s, long *t)
{
    while (*s < *t && (d[*s] == ' ' || d[*s] == '\t'))
        (*s)++;
    while (*t > *s && (d[*t - 1] == ' ' || d[*t - 1] == '\t' || d[*t - 1] == '\r'))
        (*t)--;
}

static int same(const char *d, long s, long t, const char *name)
{
    trim(d, &s, &t);
    return (long)strlen(name) == t - s && strncasecmp(d + s, name, t - s) == 0;
}

/* Looks for key in section app of the text d. Returns 0 when the section is missing, 1 when only
   the key is, 2 when both are found. at[0] and at[1] are where the key's line starts and where the
   next line starts, or, with the key missing, both where a new key of the section goes; at[2] and
   at[3] bound the key's value. */
static int find(const char *d, long n, const char *app, const char *key, long at[4])
{
    int found = 0;
    long p, e, s, t;
    const char *c;
    for (p = 0; p < n; p = e + 1) {
        for (e = p; e < n && d[e] != '\n'; e++)
            ;
        s = p;
        t = e;
        trim(d, &s, &t);
        if (s < t && d[s] == '[') {
            if (found)
                break;
            c = memchr(d + s, ']', t - s);
            if (c && same(d, s + 1, c - d, app)) {
                found = 1;
                at[0] = at[1] = e < n ? e + 1 : n;
            }
        } else if (found && s < t) {
            at[0] = at[1] = e < n ? e + 1 : n;
            c = memchr(d + s, '=', t - s);
            if (c && same(d, s, c - d, key)) {
                at[0] = p;
                at[2] = c - d + 1;
                at[3] = t;
                trim(d, &at[2], &at[3]);
                return 2;
            }
        }
    }
    return found;
}

/* Copies the key's value, or lpDefault where the file, section or key is missing, into
   lpReturnedString, cut to nSize - 1 characters; returns the number of characters copied. */
int GetPrivateProfileStringA(const char *lpAppName, const char *lpKeyName, const char *lpDefault,
                             char *lpReturnedString, int nSize, const char *lpFileName)
{
    char *path = unix_path(lpFileName);
    long n, at[4];
    char *d = read_file(path, &n);
    const char *src = lpDefault;
    long len = strlen(src);
    if (find(d, n, lpAppName, lpKeyName, at) == 2) {
        src = d + at[2];
        len = at[3] - at[2];
    }
    if (len > nSize - 1)
        len = nSize - 1;
    memcpy(lpReturnedString, src, len);
    lpReturnedString[len] = '\0';
    free(d);
    free(path);
    return (int)len;
}

/* Sets the key to lpString, creating the file, section or key where missing and keeping the rest
   of the file; returns 0 when the file can't be written. */
int WritePrivateProfileStringA(const char *lpAppName, const char *lpKeyName, const char *lpString,
                               const char *lpFileName)
{
    char *path = unix_path(lpFileName);
    long n, at[4];
    char *d = read_file(path, &n);
    int found = find(d, n, lpAppName, lpKeyName, at);
    FILE *f = fopen(path, "wb");
    if (f) {
        if (!found)
            at[0] = at[1] = n;
        fwrite(d, 1, at[0], f);
        if (at[0] > 0 && d[at[0] - 1] != '\n')
            fputs("\r\n", f);
        if (!found)
            fprintf(f, "[%s]\r\n", lpAppName);
        fprintf(f, "%s=%s\r\n", lpKeyName, lpString);
        fwrite(d + at[1], 1, n - at[1], f);
        fclose(f);
    }
    free(d);
    free(path);
    return f != NULL;
}
