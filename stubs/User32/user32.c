/* Stands in for Windows' user32.dll: SendMessageA, which garteRix's tree (TreeFor3Hmis.reshTreScrll)
   sends to scroll itself to the left (WM_HSCROLL): under Mono there is no Windows window behind the
   handle, so the message is not processed and 0 is given back, as Windows does for such a message.
   And what 263_runInst's ModStart calls: FindWindowA and IsWindow look among the X server's windows
   (by the UTF-8 title, _NET_WM_NAME or WM_NAME; a handle is the X window's id), SetWindowPos (its
   topmost order: there is no Windows window manager here) does nothing and succeeds, and
   MsgWaitForMultipleObjects waits for the processes kernel32's CreateProcessA started (a handle is
   a pid): the index of one that has ended, WAIT_TIMEOUT, or WAIT_FAILED for no handle. */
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
