/* Stand-in for Windows' kernel32.dll: GetPrivateProfileString and WritePrivateProfileString,
 * reading and writing real INI files ([Section] lines and key=value lines).
 * Built as libkernel32.so; the tool's <exe>.config maps "kernel32.dll" to it (dllmap).
 * Mono on Linux passes strings and StringBuilder buffers as UTF-8 char*, so nSize and the return
 * values count bytes, as the ANSI (...A) functions count chars. Section and key names match
 * without regard to case, and '\' in a path separates folders, as on Windows. Lines this code
 * writes end with CRLF. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* One line of the file: raw text, and either its section name or its key and value (trimmed). */
typedef struct { char *raw, *sec, *key, *val; } Line;
typedef struct { char *buf, *copy; Line *line; int n, bom; } Ini;

/* Windows path -> Linux path: '\' separates folders. Caller frees. */
static char *fixpath(const char *p)
{
    char *s = strdup(p), *c;
    for (c = s; *c; c++) if (*c == '\\') *c = '/';
    return s;
}

static char *trim(char *s)
{
    char *e;
    while (*s == ' ' || *s == '\t') s++;
    e = s + strlen(s);
    while (e > s && (e[-1] == ' ' || e[-1] == '\t')) *--e = 0;
    return s;
}

/* Reads and parses the file. A missing file gives no lines. */
static void ini_load(Ini *ini, const char *path)
{
    FILE *f = fopen(path, "rb");
    long len = 0;
    char *p, *e;
    int i;
    memset(ini, 0, sizeof *ini);
    if (f) {
        fseek(f, 0, SEEK_END);
        len = ftell(f);
        fseek(f, 0, SEEK_SET);
    }
    ini->buf = malloc(len + 1);
    len = f ? (long)fread(ini->buf, 1, len, f) : 0;
    ini->buf[len] = 0;
    if (f) fclose(f);
    ini->line = calloc(len + 1, sizeof(Line));
    p = ini->buf;
    ini->bom = strncmp(p, "\xEF\xBB\xBF", 3) == 0;     /* UTF-8 BOM: skipped, kept on writing */
    p += ini->bom ? 3 : 0;
    while (*p) {
        ini->line[ini->n++].raw = p;
        p += strcspn(p, "\r\n");
        if (*p == '\r' && p[1] == '\n') *p++ = 0;
        if (*p) *p++ = 0;
    }
    /* Parse a copy, so that raw lines stay as they were for writing back. */
    ini->copy = malloc(len + 1);
    memcpy(ini->copy, ini->buf, len + 1);
    for (i = 0; i < ini->n; i++) {
        Line *l = &ini->line[i];
        p = trim(ini->copy + (l->raw - ini->buf));
        if (*p == '[' && (e = strchr(p, ']'))) {
            *e = 0;
            l->sec = trim(p + 1);
        } else if ((e = strchr(p, '='))) {
            *e = 0;
            l->key = trim(p);
            l->val = trim(e + 1);
        }
    }
}

static void ini_free(Ini *ini)
{
    free(ini->buf);
    free(ini->copy);
    free(ini->line);
}

/* Line index of section app, or -1. */
static int find_section(Ini *ini, const char *app)
{
    int i;
    for (i = 0; i < ini->n; i++)
        if (ini->line[i].sec && strcasecmp(ini->line[i].sec, app) == 0) return i;
    return -1;
}

/* Index just past the section that starts at line sec (next "[...]" line or end of file). */
static int section_end(Ini *ini, int sec)
{
    int i = sec + 1;
    while (i < ini->n && !ini->line[i].sec) i++;
    return i;
}

/* Line index of key in the section starting at sec, or -1. */
static int find_key(Ini *ini, int sec, const char *key)
{
    int i, end = section_end(ini, sec);
    for (i = sec + 1; i < end; i++)
        if (ini->line[i].key && strcasecmp(ini->line[i].key, key) == 0) return i;
    return -1;
}

/* Copies src into out (n >= 1 bytes) without cutting a UTF-8 character; returns bytes copied. */
static int copy_out(char *out, const char *src, int n)
{
    int len = (int)strlen(src);
    if (len > n - 1) {
        len = n - 1;
        while (len > 0 && ((unsigned char)src[len] & 0xC0) == 0x80) len--;
    }
    memcpy(out, src, len);
    out[len] = 0;
    return len;
}

int GetPrivateProfileString(const char *lpAppName, const char *lpKeyName, const char *lpDefault,
                            char *lpReturnedString, int nSize, const char *lpFileName)
{
    Ini ini;
    char *path, *val, *def;
    int i, sec, key, end, used = 0, len;

    if (!lpReturnedString || nSize <= 0) return 0;
    lpReturnedString[0] = 0;
    if (!lpFileName) return 0;
    path = fixpath(lpFileName);
    ini_load(&ini, path);
    free(path);
    sec = lpAppName ? find_section(&ini, lpAppName) : -1;

    if (!lpAppName || !lpKeyName) {
        /* All section names, or all key names of the section: each ends with NUL and the list with
         * one more NUL. A list cut for a small buffer returns nSize - 2, as on Windows. */
        i = lpAppName ? sec + 1 : 0;
        end = lpAppName ? (sec < 0 ? 0 : section_end(&ini, sec)) : ini.n;
        for (; i < end; i++) {
            val = lpAppName ? ini.line[i].key : ini.line[i].sec;
            if (!val) continue;
            len = (int)strlen(val);
            if (used + len + 2 > nSize) {          /* cut the last name, end with two NULs */
                if (nSize < 2) break;
                memcpy(lpReturnedString + used, val, nSize - 2 - used);
                lpReturnedString[nSize - 2] = lpReturnedString[nSize - 1] = 0;
                used = nSize - 2;
                break;
            }
            memcpy(lpReturnedString + used, val, len + 1);
            used += len + 1;
        }
        if (used < nSize) lpReturnedString[used] = 0;
        ini_free(&ini);
        return used;
    }

    key = sec >= 0 ? find_key(&ini, sec, lpKeyName) : -1;
    if (key >= 0) {
        val = ini.line[key].val;
        len = (int)strlen(val);
        if (len >= 2 && (val[0] == '"' || val[0] == '\'') && val[len - 1] == val[0]) {
            val[len - 1] = 0;      /* a value in matching quotes loses the quotes */
            val++;
        }
        used = copy_out(lpReturnedString, val, nSize);
    } else {
        def = strdup(lpDefault ? lpDefault : "");
        for (len = (int)strlen(def); len > 0 && def[len - 1] == ' '; len--) def[len - 1] = 0;
        used = copy_out(lpReturnedString, def, nSize);
        free(def);
    }
    ini_free(&ini);
    return used;
}

int WritePrivateProfileString(const char *lpAppName, const char *lpKeyName, const char *lpString,
                              const char *lpFileName)
{
    Ini ini;
    char *path;
    int i, sec, end, key = -1, add, ok;
    FILE *f;

    if (!lpAppName) return !lpKeyName && !lpString;    /* all NULL means "flush": nothing to do */
    if (!lpFileName) return 0;
    path = fixpath(lpFileName);
    ini_load(&ini, path);
    sec = find_section(&ini, lpAppName);
    end = sec >= 0 ? section_end(&ini, sec) : ini.n;
    if (sec >= 0 && lpKeyName) key = find_key(&ini, sec, lpKeyName);
    if (sec < 0 && (!lpKeyName || !lpString)) {        /* deleting from a missing section */
        ini_free(&ini);
        free(path);
        return 1;
    }
    /* A new key in an existing section goes after the section's last non-blank line. */
    add = sec >= 0 && key < 0 && lpKeyName && lpString;
    while (add && end > sec + 1 && ini.line[end - 1].raw[strspn(ini.line[end - 1].raw, " \t")] == 0) end--;

    f = fopen(path, "wb");
    free(path);
    if (!f) {
        ini_free(&ini);
        return 0;
    }
    if (ini.bom) fputs("\xEF\xBB\xBF", f);
    for (i = 0; i < ini.n; i++) {
        if (add && i == end) fprintf(f, "%s=%s\r\n", lpKeyName, lpString);
        if (!lpKeyName && sec >= 0 && i >= sec && i < end) continue;   /* delete the section */
        if (i == key) {
            if (lpString) fprintf(f, "%s=%s\r\n", lpKeyName, lpString); /* else delete the key */
            continue;
        }
        fprintf(f, "%s\r\n", ini.line[i].raw);
    }
    if (add && end == ini.n) fprintf(f, "%s=%s\r\n", lpKeyName, lpString);
    if (sec < 0) fprintf(f, "[%s]\r\n%s=%s\r\n", lpAppName, lpKeyName, lpString);
    ok = !ferror(f);
    if (fclose(f) != 0) ok = 0;
    ini_free(&ini);
    return ok;
}
