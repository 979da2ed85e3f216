/* Stands in for Windows' user32.dll: SendMessageA, which garteRix's tree (TreeFor3Hmis.reshTreScrll)
   sends to scroll itself to the left (WM_HSCROLL): under Mono there is no Windows window behind the
   handle, so the message is not processed and 0 is given back, as Windows does for such a message.
   And what 263_runInst's ModStart calls: FindWindowA and IsWindow look among the X server's windows
   (by the UTF-8 title, _NET_WM_NAME or WM_NAME; a handle is the X window's id), SetWindowPos (its
   topmost order: there is no Windows window manager here) does nothing and succeeds, and
   MsgWaitForMultipleObjects waits for the processes kernel32's CreateProcessA started (a handle is
   a pid): the index of one that has ended, WAIT_TIMEOUT, or WAIT_FAILED for no handle.
   And what BraneRa's AToMod declares for 372_VeldeLix's window search (PubFun.FindHwnd): FindWindowExA (the X
   window's children, 0 the root, after the one given, by title when one is given) and GetWindowTextA (the
   UTF-8 title, cut to the buffer). */
#include <X11/Xatom.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <errno.h>
#include <stdlib.h>
#include <string.h>
#include <sys/wait.h>
#include <time.h>
#include <unistd.h>

int SendMessageA(int hwnd, int msg, int wParam, const char *lParam)
{
    (void)hwnd; (void)msg; (void)wParam; (void)lParam;
    return 0;
}

static int title_is(Display *d, Window w, const char *name)
{
    Atom utf8 = XInternAtom(d, "UTF8_STRING", False), type;
    int format, same = 0, n;
    unsigned long items, after;
    unsigned char *data = NULL;
    XTextProperty tp;
    char **list;
    if (XGetWindowProperty(d, w, XInternAtom(d, "_NET_WM_NAME", False), 0, 1024, False, utf8, &type,
                           &format, &items, &after, &data) == Success && data) {
        same = strcmp((char *)data, name) == 0;
        XFree(data);
        if (same) return 1;
    }
    if (XGetWMName(d, w, &tp) && tp.value) {
        if (Xutf8TextPropertyToTextList(d, &tp, &list, &n) >= Success && n > 0) {
            same = strcmp(list[0], name) == 0;
            XFreeStringList(list);
        }
        XFree(tp.value);
    }
    return same;
}

/* The first window below w with that title (name) or that id (id), depth first; 0 for none. */
static Window find(Display *d, Window w, const char *name, Window id)
{
    Window root, parent, *kids = NULL, hit = 0;
    unsigned int n, i;
    if (id ? w == id : (w != DefaultRootWindow(d) && title_is(d, w, name))) return w;
    if (!XQueryTree(d, w, &root, &parent, &kids, &n)) return 0;
    for (i = 0; i < n && !hit; i++) hit = find(d, kids[i], name, id);
    if (kids) XFree(kids);
    return hit;
}

static int find_window(const char *name, int id)
{
    Display *d = XOpenDisplay(NULL);
    Window hit;
    if (!d) return 0;
    hit = find(d, DefaultRootWindow(d), name, (Window)(unsigned int)id);
    XCloseDisplay(d);
    return (int)hit;
}

int FindWindowA(const char *className, const char *windowName)
{
    (void)className;
    return windowName ? find_window(windowName, 0) : 0;
}

int FindWindowExA(int parent, int after, const char *className, const char *windowName)
{
    Display *d = XOpenDisplay(NULL);
    Window root, up, *kids = NULL, hit = 0;
    unsigned int n, i = 0;
    (void)className;
    if (!d) return 0;
    if (XQueryTree(d, parent ? (Window)(unsigned int)parent : DefaultRootWindow(d), &root, &up, &kids, &n)) {
        if (after) while (i < n && kids[i++] != (Window)(unsigned int)after) ;
        for (; i < n && !hit; i++) if (!windowName || title_is(d, kids[i], windowName)) hit = kids[i];
        if (kids) XFree(kids);
    }
    XCloseDisplay(d);
    return (int)hit;
}

int GetWindowTextA(int hwnd, char *text, int size)
{
    Display *d = XOpenDisplay(NULL);
    Atom type;
    int format, len = 0;
    unsigned long items, after;
    unsigned char *data = NULL;
    char *name = NULL;
    if (size > 0) text[0] = 0;
    if (!d || size <= 0) { if (d) XCloseDisplay(d); return 0; }
    if (XGetWindowProperty(d, (Window)(unsigned int)hwnd, XInternAtom(d, "_NET_WM_NAME", False), 0, 1024, False,
                           XInternAtom(d, "UTF8_STRING", False), &type, &format, &items, &after, &data) == Success && data)
        name = (char *)data;
    else if (XFetchName(d, (Window)(unsigned int)hwnd, &name) == 0) name = NULL;
    if (name) {
        len = strlen(name) < (size_t)size - 1 ? (int)strlen(name) : size - 1;
        memcpy(text, name, len);
        text[len] = 0;
        XFree(name);
    }
    XCloseDisplay(d);
    return len;
}

int IsWindow(int hwnd)
{
    return hwnd && find_window(NULL, hwnd) ? 1 : 0;
}

int SetWindowPos(int hwnd, int after, int x, int y, int cx, int cy, int flags)
{
    (void)hwnd; (void)after; (void)x; (void)y; (void)cx; (void)cy; (void)flags;
    return 1;
}

#define WAIT_TIMEOUT 258
#define WAIT_FAILED 0xFFFFFFFF

static int ended(int pid)
{
    int status;
    int r = waitpid(pid, &status, WNOHANG);
    return r == pid || (r == -1 && errno == ECHILD);
}

unsigned int MsgWaitForMultipleObjects(int count, const int *handles, int waitAll, int ms, int wakeMask)
{
    struct timespec start, now;
    int i;
    (void)waitAll; (void)wakeMask;
    for (i = 0; i < count; i++) if (handles[i] <= 0) return WAIT_FAILED;
    clock_gettime(CLOCK_MONOTONIC, &start);
    for (;;) {
        for (i = 0; i < count; i++) if (ended(handles[i])) return i;
        clock_gettime(CLOCK_MONOTONIC, &now);
        if ((now.tv_sec - start.tv_sec) * 1000 + (now.tv_nsec - start.tv_nsec) / 1000000 >= ms)
            return WAIT_TIMEOUT;
        usleep(1000);
    }
}
