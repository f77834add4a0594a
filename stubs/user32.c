/* Stand-in for the Windows user32.dll window functions that frmMain calls, done over X11 (Xlib).
 * Built into libuser32.so, which Mono finds for "user32.dll" and "user32" on LD_LIBRARY_PATH.
 * A window handle is the X window id. Only EnumWindows, GetWindowTextA, GetWindowTextLengthA,
 * ShowWindow, SetWindowPos, SetActiveWindow and SetForegroundWindow are here. */
#include <X11/Xlib.h>
#include <stdint.h>
#include <string.h>

typedef int (*EnumWindowsProc)(intptr_t hwnd, int lParam);

static Display *dpy;
static int (*mono_handler)(Display *, XErrorEvent *);

/* X errors on this connection (a window gone, focus on an unmapped window) are ignored. */
static int ignore_error(Display *d, XErrorEvent *e) { (void)d; (void)e; return 0; }

static Display *begin(void)
{
    if (!dpy) dpy = XOpenDisplay(NULL);
    if (dpy) mono_handler = XSetErrorHandler(ignore_error);
    return dpy;
}

static void end(void)
{
    XSync(dpy, False);
    XSetErrorHandler(mono_handler);
}

/* The title of the window, or of the first named window below it (a window manager's frame). */
static char *window_name(Window w, int depth)
{
    char *name = NULL;
    Window root, parent, *kids = NULL;
    unsigned int n, i;
    if (XFetchName(dpy, w, &name) && name) return name;
    if (depth > 0 && XQueryTree(dpy, w, &root, &parent, &kids, &n)) {
        for (i = 0; i < n && !name; i++) name = window_name(kids[i], depth - 1);
        if (kids) XFree(kids);
    }
    return name;
}

int EnumWindows(EnumWindowsProc proc, int lParam)
{
    Window root, parent, *kids = NULL;
    unsigned int n = 0, i;
    if (!begin()) return 0;
    XQueryTree(dpy, DefaultRootWindow(dpy), &root, &parent, &kids, &n);
    end();
    /* Topmost first, as Windows enumerates them; X lists the stack bottom first. */
    for (i = n; i > 0; i--)
        if (!proc((intptr_t)kids[i - 1], lParam)) break;
    if (kids) XFree(kids);
    return 1;
}

int GetWindowTextLengthA(intptr_t hwnd)
{
    char *name;
    int len = 0;
    if (!begin()) return 0;
    name = window_name((Window)hwnd, 2);
    end();
    if (name) { len = (int)strlen(name); XFree(name); }
    return len;
}

int GetWindowTextA(intptr_t hwnd, char *buf, int cch)
{
    char *name;
    int len = 0;
    if (cch <= 0 || !begin()) return 0;
    name = window_name((Window)hwnd, 2);
    end();
    if (name) {
        len = (int)strlen(name);
        if (len > cch - 1) len = cch - 1;
        memcpy(buf, name, len);
        XFree(name);
    }
    buf[len] = 0;
    return len;
}

int ShowWindow(intptr_t hwnd, int nCmdShow)
{
    XWindowAttributes a;
    int was_visible = 0;
    if (!begin()) return 0;
    if (XGetWindowAttributes(dpy, (Window)hwnd, &a)) was_visible = a.map_state != IsUnmapped;
    if (nCmdShow == 0) XUnmapWindow(dpy, (Window)hwnd);  /* SW_HIDE */
    else XMapWindow(dpy, (Window)hwnd);
    end();
    return was_visible;
}

#define SWP_NOSIZE 0x1
#define SWP_NOMOVE 0x2
#define SWP_NOZORDER 0x4
#define SWP_SHOWWINDOW 0x40

int SetWindowPos(intptr_t hwnd, intptr_t after, int x, int y, int cx, int cy, int flags)
{
    Window w = (Window)hwnd;
    if (!begin()) return 0;
    if (!(flags & SWP_NOMOVE)) XMoveWindow(dpy, w, x, y);
    if (!(flags & SWP_NOSIZE) && cx > 0 && cy > 0) XResizeWindow(dpy, w, cx, cy);
    if (!(flags & SWP_NOZORDER)) {
        if (after == 0 || after == -1) XRaiseWindow(dpy, w);       /* HWND_TOP, HWND_TOPMOST */
        else if (after == 1) XLowerWindow(dpy, w);                 /* HWND_BOTTOM */
        /* HWND_NOTOPMOST leaves a window that is not topmost where it is, as on Windows. */
    }
    if (flags & SWP_SHOWWINDOW) XMapWindow(dpy, w);
    end();
    return 1;
}

/* Raises the window and gives it the input focus; returns the window that had the focus. */
static intptr_t activate(intptr_t hwnd)
{
    Window old = 0;
    int revert;
    if (!begin()) return 0;
    XGetInputFocus(dpy, &old, &revert);
    XRaiseWindow(dpy, (Window)hwnd);
    XSetInputFocus(dpy, (Window)hwnd, RevertToParent, CurrentTime);
    end();
    return (intptr_t)old;
}

int SetActiveWindow(intptr_t hwnd) { return (int)activate(hwnd); }

int SetForegroundWindow(intptr_t hwnd) { activate(hwnd); return 1; }
