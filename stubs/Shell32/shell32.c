/* Stand-in for shell32.dll (Windows shell), only the functions the program calls: ShellExecuteA (below,
 * 263_runInst's first installer) and SHGetFileInfoA,
 * from BraneRa's AToMod.GetIcon (the icon of a file type, shown in DocTo3Hmisweb's list) and ZaltaTro's
 * ClToMod.GetIcon (the file-type icons that the site's lists show, GARRAVEX.ICO.GetCreat).
 * Mono loads it as libshell32.so for the unchanged Declare. There is no Windows shell here, so
 * every file type gets one plain document icon, 16x16 with SHGFI_SMALLICON, else 32x32.
 * Under Mono an icon handle is a libgdiplus image (Icon.FromHandle clones it), and the caller
 * keeps the handle in a 32-bit field, so the image is copied to memory below 2 GB. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <malloc.h>
#include <string.h>
#include <sys/mman.h>

typedef struct {
    int hIcon;
    int iIcon;
    unsigned int dwAttributes;
    char szDisplayName[260];
    char szTypeName[80];
} SHFILEINFOA;

#define SHGFI_SMALLICON 0x1
#define SHGFI_ICON 0x100
#define PixelFormat32bppARGB 0x26200A

typedef int (*CreateBitmapFn)(int, int, int, int, void *, void **);
typedef int (*SetPixelFn)(void *, int, int, unsigned int);
typedef struct { unsigned int version; void *callback; int noThread, noCodecs; } StartupInput;
typedef int (*StartupFn)(unsigned long *, const StartupInput *, void *);
#define GdiplusNotInitialized 18

int SHGetFileInfoA(const char *path, unsigned int attributes, SHFILEINFOA *psfi, unsigned int cb, unsigned int flags)
{
    void *gdip, *bmp = NULL, *low;
    CreateBitmapFn create;
    SetPixelFn setPixel;
    int s, m, x, y;
    size_t n;

    if (psfi == NULL) return 0;
    memset(psfi, 0, sizeof *psfi);
    if (!(flags & SHGFI_ICON)) return 1;
    gdip = dlopen("libgdiplus.so.0", RTLD_NOW);
    if (gdip == NULL) return 0;
    create = (CreateBitmapFn)dlsym(gdip, "GdipCreateBitmapFromScan0");
    setPixel = (SetPixelFn)dlsym(gdip, "GdipBitmapSetPixel");
    s = (flags & SHGFI_SMALLICON) ? 16 : 32;
    m = s / 8;
    if (create == NULL || setPixel == NULL) return 0;
    /* A process that has drawn nothing yet (a web site) has not started GDI+: start it, as Windows has. */
    if (create(s, s, 0, PixelFormat32bppARGB, NULL, &bmp) == GdiplusNotInitialized) {
        StartupInput input = { 1, NULL, 0, 0 };
        unsigned long token;
        StartupFn startup = (StartupFn)dlsym(gdip, "GdiplusStartup");
        if (startup == NULL || startup(&token, &input, NULL) != 0) return 0;
        bmp = NULL;
        if (create(s, s, 0, PixelFormat32bppARGB, NULL, &bmp) != 0) return 0;
    } else if (bmp == NULL) return 0;
    /* A white page with a grey border, on a transparent ground. */
    for (y = 0; y < s; y++)
        for (x = m; x < s - m; x++)
            setPixel(bmp, x, y, (x == m || x == s - m - 1 || y == 0 || y == s - 1) ? 0xFF606060u : 0xFFFFFFFFu);
    n = malloc_usable_size(bmp);
    low = mmap(NULL, n, PROT_READ | PROT_WRITE, MAP_PRIVATE | MAP_ANONYMOUS | MAP_32BIT, -1, 0);
    if (low == MAP_FAILED) return 0;
    memcpy(low, bmp, n);
    psfi->hIcon = (int)(long)low;
    return 1;
}

/* ShellExecuteA, as 263_runInst starts its first installer: the file ('\' read as '/') is run
 * with its parameters (split at spaces); more than 32 when it started, else SE_ERR_FNF (2). */
#include <spawn.h>
#include <stdlib.h>
extern char **environ;

int ShellExecuteA(int hwnd, const char *op, const char *file, const char *params, const char *dir, int show)
{
    char *path = strdup(file), *args = strdup(params ? params : ""), *argv[32], *c;
    int argc = 1, ok;
    pid_t pid;
    (void)hwnd; (void)op; (void)dir; (void)show;
    for (c = path; *c; c++) if (*c == '\\') *c = '/';
    argv[0] = path;
    for (c = strtok(args, " "); c && argc < 31; c = strtok(NULL, " ")) argv[argc++] = c;
    argv[argc] = NULL;
    ok = posix_spawnp(&pid, path, NULL, NULL, argv, environ) == 0;
    free(path);
    free(args);
    return ok ? 42 : 2;
}
