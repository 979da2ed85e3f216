/* Stand-in for the INI-file functions of Windows' kernel32.dll (GetPrivateProfileStringA,
 * WritePrivateProfileStringA) and the process functions of 263_runInst (CreateProcessA, CloseHandle,
 * Sleep; see below), which the program declares with `Declare ... Lib "kernel32"` and
 * [DllImport("kernel32")]. Built to libkernel32.so, which Mono loads for "kernel32".
 * Strings are Mono's Ansi marshalling: UTF-8. Paths come with backslashes: '\' is read as '/'.
 * Sections and keys are matched case-insensitively; values are trimmed and lose enclosing quotes.
 *
 * Mono hands `ByVal s As String` of a VB Declare over as VBByRefStr and, on return, turns the first
 * N bytes of each buffer back into the string, N being its length in characters. The returned
 * count is therefore given in UTF-16 characters, and an input string holding multi-byte characters
 * is cut, in its buffer, to the whole characters that fit in N bytes, so that Mono can read it. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *read_file(const char *path, size_t *len)
{
    FILE *f = fopen(path, "rb");
    char *buf;
    long n;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    fseek(f, 0, SEEK_SET);
    buf = malloc(n + 1);
    *len = fread(buf, 1, n, f);
    buf[*len] = 0;
    fclose(f);
    return buf;
}

static char *unix_path(const char *p)
{
    char *s = strdup(p), *c;
    for (c = s; *c; c++) if (*c == '\\') *c = '/';
    return s;
}

/* UTF-16 length of a UTF-8 string of n bytes. */
static int u16len(const char *s, size_t n)
{
    int k = 0;
    size_t i;
    for (i = 0; i < n; i++) {
        unsigned char c = s[i];
        if ((c & 0xC0) != 0x80) k += c >= 0xF0 ? 2 : 1;
    }
    return k;
}

/* Makes the first (length in characters) bytes of an input buffer readable UTF-8 for Mono. */
static void settle(char *s)
{
    size_t n, cut = 0, i = 0;
    if (!s) return;
    n = strlen(s);
    size_t chars = u16len(s, n);
    if (chars == n) return;
    while (i < n) {
        unsigned char c = s[i];
        size_t w = c >= 0xF0 ? 4 : c >= 0xE0 ? 3 : c >= 0xC0 ? 2 : 1;
        if (i + w > chars) break;
        i += w;
        cut = i;
    }
    memset(s + cut, 0, n - cut);
}

/* Bounds of a line's trimmed text. */
static void trim(const char **b, const char **e)
{
    while (*b < *e && isspace((unsigned char)**b)) (*b)++;
    while (*e > *b && isspace((unsigned char)(*e)[-1])) (*e)--;
}

static int same(const char *b, const char *e, const char *name)
{
    return name && (size_t)(e - b) == strlen(name) && strncasecmp(b, name, e - b) == 0;
}

/* One parsed line of the file. */
struct line { const char *start, *next, *name, *name_end, *val, *val_end; int section; };

static const char *parse(const char *p, struct line *l)
{
    const char *e = p, *b = p, *eq;
    while (*e && *e != '\n') e++;
    l->start = p;
    l->next = *e ? e + 1 : e;
    l->section = 0;
    l->name = NULL;
    trim(&b, &e);
    if (b < e && *b == '[') {
        const char *r = memchr(b, ']', e - b);
        if (r) { l->section = 1; l->name = b + 1; l->name_end = r; trim(&l->name, &l->name_end); }
    } else if (b < e && *b != ';' && (eq = memchr(b, '=', e - b))) {
        l->name = b; l->name_end = eq; trim(&l->name, &l->name_end);
        l->val = eq + 1; l->val_end = e; trim(&l->val, &l->val_end);
    }
    return l->next;
}

/* Copies at most room bytes of whole UTF-8 characters; returns the bytes copied. */
static size_t put(char *dst, const char *src, size_t n, size_t room)
{
    while (n > room) {
        do n--; while (n > 0 && ((unsigned char)src[n] & 0xC0) == 0x80);
    }
    memcpy(dst, src, n);
    return n;
}

int GetPrivateProfileStringA(char *app, char *key, char *def, char *ret, int size, char *file)
{
    size_t len = 0, n = 0;
    char *path = unix_path(file ? file : "");
    char *text = read_file(path, &len);
    const char *p = text;
    int in = 0, found = 0, count = 0;
    struct line l;
    if (size <= 0) { free(path); free(text); return 0; }
    if (text && !strncmp(text, "\xEF\xBB\xBF", 3)) p += 3;
    while (p && *p && !found) {
        p = parse(p, &l);
        if (l.section) in = same(l.name, l.name_end, app);
        else if (in && l.name && !key) {
            /* No key: every key of the section, each ended by a null, and a last null. */
            if (size < 2 || n + (l.name_end - l.name) + 2 > (size_t)size) {
                n += put(ret + n, l.name, l.name_end - l.name, size < 2 ? 0 : size - 2 - n);
                ret[n++] = 0;
                break;
            }
            n += put(ret + n, l.name, l.name_end - l.name, l.name_end - l.name);
            ret[n++] = 0;
        } else if (in && l.name && same(l.name, l.name_end, key)) {
            const char *v = l.val, *ve = l.val_end;
            if (ve - v >= 2 && (*v == '"' || *v == '\'') && ve[-1] == *v) { v++; ve--; }
            n = put(ret, v, ve - v, size - 1);
            found = 1;
        }
    }
    if (!key) {
        ret[n] = 0;
        count = n ? u16len(ret, n) : 0;
    } else {
        if (!found) {
            const char *d = def ? def : "", *de = d + strlen(d);
            while (de > d && de[-1] == ' ') de--;
            n = put(ret, d, de - d, size - 1);
        }
        ret[n] = 0;
        count = u16len(ret, n);
    }
    settle(app); settle(key); settle(def); settle(file);
    free(path);
    free(text);
    return count;
}

int WritePrivateProfileStringA(char *app, char *key, char *value, char *file)
{
    size_t len = 0;
    char *path = unix_path(file ? file : "");
    char *text = read_file(path, &len);
    const char *p = text ? text : "", *sec_end = NULL, *cut = NULL, *cut_end = NULL;
    int in = 0, ok = 0;
    struct line l;
    FILE *f;
    while (*p) {
        const char *at = p;
        p = parse(p, &l);
        if (l.section) {
            if (in) break;
            in = same(l.name, l.name_end, app);
            if (in) { sec_end = l.next; if (!key) { cut = at; cut_end = l.next; } }
        } else if (in) {
            if (!key) cut_end = l.next;
            else if (l.name && same(l.name, l.name_end, key)) { cut = at; cut_end = l.next; }
            if (l.name) sec_end = l.next;
        }
    }
    if (!app) goto done;
    ok = 1;
    if (!cut && !sec_end && !(key && value)) goto done;
    f = fopen(path, "wb");
    ok = 0;
    if (!f) goto done;
    if (cut) {
        /* Replace (or, with no value or no key, drop) the key's line, or drop the section. */
        fwrite(text, 1, cut - text, f);
        if (key && value) fprintf(f, "%s=%s\r\n", key, value);
        fputs(cut_end, f);
    } else if (sec_end) {
        fwrite(text, 1, sec_end - text, f);
        if (sec_end[-1] != '\n') fputs("\r\n", f);
        if (key && value) fprintf(f, "%s=%s\r\n", key, value);
        fputs(sec_end, f);
    } else {
        if (len) fwrite(text, 1, len, f);
        if (len && text[len - 1] != '\n') fputs("\r\n", f);
        if (key && value) fprintf(f, "[%s]\r\n%s=%s\r\n", app, key, value);
    }
    ok = fclose(f) == 0;
done:
    settle(app); settle(key); settle(value); settle(file);
    free(path);
    free(text);
    return ok;
}

/* CreateProcessA, CloseHandle and Sleep, as 263_runInst's ExecCmd calls them: the command line is
 * split as Windows does (spaces, double quotes group), '\' read as '/', and its program, a path or a
 * name on the PATH, started (posix_spawnp). The process handle is the child's pid, which user32's
 * MsgWaitForMultipleObjects waits for. A program not found gives 0 (failure) and no handle. */
#include <spawn.h>
#include <unistd.h>
extern char **environ;

typedef struct { int hProcess, hThread, dwProcessId, dwThreadID; } PROCESS_INFORMATION;

int CreateProcessA(int app, const char *cmdline, int pa, int ta, int inherit, int flags, int env,
                   int dir, void *startup, PROCESS_INFORMATION *pi)
{
    char *line = unix_path(cmdline), *argv[64], *p = line, *out;
    int argc = 0, quoted;
    pid_t pid;
    memset(pi, 0, sizeof *pi);
    while (*p && argc < 63) {
        while (*p == ' ' || *p == '\t') p++;
        if (!*p) break;
        argv[argc++] = out = p;
        for (quoted = 0; *p && (quoted || (*p != ' ' && *p != '\t')); p++) {
            if (*p == '"') quoted = !quoted;
            else *out++ = *p;
        }
        if (*p) p++;
        *out = 0;
    }
    argv[argc] = NULL;
    if (argc == 0 || posix_spawnp(&pid, argv[0], NULL, NULL, argv, environ) != 0) {
        free(line);
        return 0;
    }
    free(line);
    pi->hProcess = pi->dwProcessId = pid;
    return 1;
}

int CloseHandle(int handle)
{
    (void)handle;
    return 1;
}

void Sleep(int ms)
{
    usleep((useconds_t)ms * 1000);
}
