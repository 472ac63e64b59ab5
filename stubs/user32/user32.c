/*
 * Stand-in for the Windows library user32.dll, for WindowPonies under Mono on X11.
 * Built as libuser32.so beside WindowPonies.exe, where Mono looks for "user32.dll".
 * It answers only the functions the program declares, from the X display it runs on:
 * top-level windows are the children of the root window, and each is named by its
 * first child where it has one (a Mono form's Handle), else by itself.
 * ShowWindow does what Windows does for a window of the program's own WinForms: it has the
 * toolkit show that control (System.Windows.Forms.Control.FromHandle(hwnd).Show(), through
 * Mono's embedding API, whose functions the running mono process exports); any other window
 * is mapped and raised.
 */
#include <X11/Xlib.h>
#include <mono/jit/jit.h>
#include <mono/metadata/assembly.h>
#include <stdint.h>
#include <stdlib.h>

typedef struct { int left, top, right, bottom; } RECT;
typedef int (*EnumProc)(int hwnd, int lParam);

static Display *dpy;
static int failed;
static int (*previousHandler)(Display *, XErrorEvent *);

/* Errors on this library's own connection (a window closed since) are noted, not fatal. */
static int onError(Display *d, XErrorEvent *e)
{
    if (d == dpy) {
        failed = 1;
        return 0;
    }
    return previousHandler ? previousHandler(d, e) : 0;
}

static Display *display(void)
{
    if (!dpy) {
        dpy = XOpenDisplay(NULL);
        if (dpy)
            previousHandler = XSetErrorHandler(onError);
    }
    return dpy;
}

/* The children of w, bottom-most first; 0 when w names no window. */
static int children(Window w, Window *parent, Window **list, unsigned int *count)
{
    Window root;
    failed = 0;
    *list = NULL;
    *count = 0;
    if (!XQueryTree(dpy, w, &root, parent, list, count) || failed) {
        *count = 0;
        return 0;
    }
    return 1;
}

/* The top-level window that holds w, or 0. */
static Window topLevel(Window w)
{
    Window root = DefaultRootWindow(dpy), parent, *list;
    unsigned int count;
    while (w && w != root) {
        if (!children(w, &parent, &list, &count))
            return 0;
        if (list)
            XFree(list);
        if (parent == root)
            return w;
        w = parent;
    }
    return 0;
}

/* The handle the program knows a top-level window by: its first child, else itself. */
static int handleOf(Window top)
{
    Window parent, *list, name = top;
    unsigned int count;
    if (!top)
        return 0;
    if (children(top, &parent, &list, &count) && count > 0)
        name = list[0];
    if (list)
        XFree(list);
    return (int)name;
}

static int attributes(Window top, XWindowAttributes *a)
{
    failed = 0;
    return top && XGetWindowAttributes(dpy, top, a) && !failed;
}

int WindowFromPoint(int x, int y)
{
    Window parent, *list;
    unsigned int count;
    XWindowAttributes a;
    int found = 0;
    if (!display() || !children(DefaultRootWindow(dpy), &parent, &list, &count))
        return 0;
    for (int i = (int)count - 1; i >= 0 && !found; i--)
        if (attributes(list[i], &a) && a.map_state == IsViewable && x >= a.x && y >= a.y
            && x < a.x + a.width + 2 * a.border_width && y < a.y + a.height + 2 * a.border_width)
            found = handleOf(list[i]);
    if (list)
        XFree(list);
    return found;
}

int GetAncestor(int hwnd, int flags)
{
    (void)flags;
    if (!hwnd || !display())
        return 0;
    return handleOf(topLevel((Window)(unsigned int)hwnd));
}

int GetWindowRect(int hwnd, RECT *rect)
{
    XWindowAttributes a;
    if (!hwnd || !display() || !attributes(topLevel((Window)(unsigned int)hwnd), &a))
        return 0;
    rect->left = a.x;
    rect->top = a.y;
    rect->right = a.x + a.width + 2 * a.border_width;
    rect->bottom = a.y + a.height + 2 * a.border_width;
    return 1;
}

int IsWindowVisible(int hwnd)
{
    XWindowAttributes a;
    if (!hwnd || !display())
        return 0;
    return attributes(topLevel((Window)(unsigned int)hwnd), &a) && a.map_state == IsViewable;
}

int GetForegroundWindow(void)
{
    Window focus;
    int revert;
    if (!display())
        return 0;
    XGetInputFocus(dpy, &focus, &revert);
    if (focus == None || focus == PointerRoot)
        return 0;
    return handleOf(topLevel(focus));
}

int EnumWindows(EnumProc callback, int lParam)
{
    Window parent, *list;
    unsigned int count;
    if (!display() || !children(DefaultRootWindow(dpy), &parent, &list, &count))
        return 0;
    for (int i = (int)count - 1; i >= 0; i--)
        if (!callback(handleOf(list[i]), lParam))
            break;
    if (list)
        XFree(list);
    return 1;
}

/* Shows the program's WinForms control named by hwnd as the toolkit does; 0 when hwnd names none. */
static int showControl(int hwnd)
{
    static MonoClass *control;
    MonoObject *found, *error = NULL;
    intptr_t handle = (intptr_t)(unsigned int)hwnd;
    void *args[] = { &handle };
    if (!control) {
        MonoAssemblyName *name = mono_assembly_name_new("System.Windows.Forms");
        MonoAssembly *forms = name ? mono_assembly_loaded(name) : NULL;
        if (forms)
            control = mono_class_from_name(mono_assembly_get_image(forms), "System.Windows.Forms", "Control");
        if (!control)
            return 0;
    }
    found = mono_runtime_invoke(mono_class_get_method_from_name(control, "FromHandle", 1), NULL, args, &error);
    if (!found || error)
        return 0;
    mono_runtime_invoke(mono_class_get_method_from_name(control, "Show", 0), found, NULL, &error);
    return !error;
}

int ShowWindow(int hwnd, int command)
{
    Window top;
    (void)command;
    if (hwnd && showControl(hwnd))
        return 1;
    if (!hwnd || !display() || !(top = topLevel((Window)(unsigned int)hwnd)))
        return 0;
    XMapSubwindows(dpy, top);
    XMapRaised(dpy, top);
    XFlush(dpy);
    return 1;
}
