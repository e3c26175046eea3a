/*
 * Stand-in for the Windows entry points (kernel32, user32) that RONIN calls and Linux lacks.
 * It is not Windows: Ronin.exe.config maps kernel32 and user32 here on other systems, so the
 * program's own calls run unchanged. It works over X11 (Xlib) on the display in DISPLAY:
 * the handle Mono gives a form is its X client window, whose parent is the top-level window
 * that Mono moves and sizes. GetWindowPlacement reads where that window stands on the screen
 * and SetWindowPlacement moves and sizes it there; MessageBeep rings the display's bell, and
 * SetProcessWorkingSetSize hands the memory that the process has freed back to the system.
 */
#include <stdint.h>
#include <malloc.h>
#include <X11/Xlib.h>
#include <X11/Xatom.h>

#define SW_SHOWNORMAL 1
#define SW_SHOWMINIMIZED 2
#define SW_SHOWMAXIMIZED 3

typedef struct { int32_t x, y; } W32Point;
typedef struct { int32_t left, top, right, bottom; } W32Rect;
typedef struct {
    int32_t length, flags, showCmd;
    W32Point minPosition, maxPosition;
    W32Rect normalPosition;
} W32WindowPlacement;

static Display *display;

static Display *Connection(void)
{
    if (display == NULL)
        display = XOpenDisplay(NULL);
    return display;
}

/* the window's parent, or 0 */
static Window Parent(Window window)
{
    Window root, parent = 0, *children = NULL;
    unsigned int count;

    if (!XQueryTree(display, window, &root, &parent, &children, &count))
        return 0;
    if (children != NULL)
        XFree(children);
    return parent;
}

/* whether the window's _NET_WM_STATE holds the named state */
static int HasState(Window window, const char *name)
{
    Atom type, state = XInternAtom(display, name, False);
    int format, found = 0;
    unsigned long count, left, i;
    unsigned char *data = NULL;

    if (XGetWindowProperty(display, window, XInternAtom(display, "_NET_WM_STATE", False), 0, 64,
                           False, XA_ATOM, &type, &format, &count, &left, &data) == Success && data != NULL) {
        for (i = 0; i < count; i++)
            found |= ((Atom *)data)[i] == state;
        XFree(data);
    }
    return found;
}

int32_t GetWindowPlacement(void *hwnd, W32WindowPlacement *placement)
{
    Window top, frame, above, child;
    XWindowAttributes attributes;
    int x, y;

    if (Connection() == NULL || (top = Parent((Window)hwnd)) == 0 || !XGetWindowAttributes(display, top, &attributes))
        return 0;
    /* A window manager reparents the window into its frame, and places the frame where a
       window is asked to go: the position read is the frame's, so that it sets back unchanged. */
    for (frame = top; (above = Parent(frame)) != 0 && above != attributes.root; frame = above)
        ;
    XTranslateCoordinates(display, frame, attributes.root, 0, 0, &x, &y, &child);
    placement->normalPosition.left = x;
    placement->normalPosition.top = y;
    placement->normalPosition.right = x + attributes.width;
    placement->normalPosition.bottom = y + attributes.height;
    if (attributes.map_state != IsViewable || HasState(top, "_NET_WM_STATE_HIDDEN"))
        placement->showCmd = SW_SHOWMINIMIZED;
    else if (HasState(top, "_NET_WM_STATE_MAXIMIZED_VERT") && HasState(top, "_NET_WM_STATE_MAXIMIZED_HORZ"))
        placement->showCmd = SW_SHOWMAXIMIZED;
    else
        placement->showCmd = SW_SHOWNORMAL;
    return 1;
}

int32_t SetWindowPlacement(void *hwnd, const W32WindowPlacement *placement)
{
    const W32Rect *r = &placement->normalPosition;
    Window top;

    if (Connection() == NULL || (top = Parent((Window)hwnd)) == 0 || r->right <= r->left || r->bottom <= r->top)
        return 0;
    XMoveResizeWindow(display, top, r->left, r->top, r->right - r->left, r->bottom - r->top);
    XSync(display, False);
    return 1;
}

void MessageBeep(int32_t type)
{
    (void)type;
    if (Connection() != NULL) {
        XBell(display, 0);
        XFlush(display);
    }
}

int32_t SetProcessWorkingSetSize(void *process, int32_t minimum, int32_t maximum)
{
    (void)process; (void)minimum; (void)maximum;
    malloc_trim(0);
    return 1;
}
