/*
 * Stand-in for Windows' user32.dll under Mono on X11. EvdeFen.dll.config maps "user32.dll" to
 * this library; on Windows the real user32.dll is used. Only the functions the toolkit calls:
 * a window DC is a libgdiplus graphics on the control's X window, made on Mono's own X
 * connection (System.Drawing's GDIPlus.Display), so that its drawing keeps pace with Mono's.
 * Mono's Control.Handle is the control's X window; its frame (the non-client area) is the
 * window's X parent.
 */
#include <X11/Xlib.h>
#include <dlfcn.h>
#include <string.h>

typedef struct { int left, top, right, bottom; } RECT;
typedef struct {
    int cbSize;
    RECT rcScrollBar;
    int dxyLineButton, xyThumbTop, xyThumbBottom, reserved;
    int rgstate[6];
} SCROLLBARINFO;

#define RDW_FRAME 0x400
#define STATE_SYSTEM_INVISIBLE 0x8000

int GdipCreateFromXDrawable_linux(Drawable drawable, Display *display, void **graphics);
int GdipDeleteGraphics(void *graphics);

/* System.Drawing.GDIPlus.Display, read through Mono's embedding API in this process. */
static Display *mono_display(void)
{
    void *(*image_loaded)(const char *) = dlsym(RTLD_DEFAULT, "mono_image_loaded");
    void *(*class_from_name)(void *, const char *, const char *) = dlsym(RTLD_DEFAULT, "mono_class_from_name");
    void *(*field_from_name)(void *, const char *) = dlsym(RTLD_DEFAULT, "mono_class_get_field_from_name");
    void *(*domain_get)(void) = dlsym(RTLD_DEFAULT, "mono_domain_get");
    void *(*class_vtable)(void *, void *) = dlsym(RTLD_DEFAULT, "mono_class_vtable");
    void (*static_get)(void *, void *, void *) = dlsym(RTLD_DEFAULT, "mono_field_static_get_value");
    void *image, *klass, *field, *vtable;
    Display *display = NULL;

    if (!image_loaded || !class_from_name || !field_from_name || !domain_get || !class_vtable || !static_get)
        return NULL;
    image = image_loaded("System.Drawing");
    klass = image ? class_from_name(image, "System.Drawing", "GDIPlus") : NULL;
    field = klass ? field_from_name(klass, "Display") : NULL;
    vtable = field ? class_vtable(domain_get(), klass) : NULL;
    if (vtable)
        static_get(vtable, field, &display);
    return display;
}

static Window parent_of(Display *display, Window window)
{
    Window root, parent = 0, *children = NULL;
    unsigned int count;
    if (XQueryTree(display, window, &root, &parent, &children, &count) && children)
        XFree(children);
    return parent;
}

/* The DC covers the whole window: the frame where Mono gives the control a non-client area,
   else the window itself (the frame would be hidden under it). */
void *GetWindowDC(Window hWnd)
{
    Display *display = mono_display();
    XWindowAttributes window, frame_attributes;
    Window frame;
    void *graphics = NULL;
    if (!display || !hWnd || !XGetWindowAttributes(display, hWnd, &window))
        return NULL;
    frame = parent_of(display, hWnd);
    if (frame && XGetWindowAttributes(display, frame, &frame_attributes)
        && (frame_attributes.width > window.width || frame_attributes.height > window.height))
        hWnd = frame;
    if (GdipCreateFromXDrawable_linux(hWnd, display, &graphics) != 0)
        return NULL;
    return graphics;
}

int ReleaseDC(Window hWnd, void *hDC)
{
    Display *display = mono_display();
    (void)hWnd;
    if (!hDC)
        return 0;
    GdipDeleteGraphics(hDC);
    if (display)
        XFlush(display);
    return 1;
}

int RedrawWindow(Window hWnd, void *lprc, void *hrgn, unsigned int flags)
{
    Display *display = mono_display();
    Window frame;
    (void)lprc; (void)hrgn;
    if (!display || !hWnd)
        return 0;
    XClearArea(display, hWnd, 0, 0, 0, 0, True);
    if (flags & RDW_FRAME) {
        frame = parent_of(display, hWnd);
        if (frame)
            XClearArea(display, frame, 0, 0, 0, 0, True);
    }
    XFlush(display);
    return 1;
}

int GetWindowRect(Window hWnd, RECT *rect)
{
    Display *display = mono_display();
    XWindowAttributes attributes;
    Window frame, child;
    int x, y;
    if (!display || !hWnd || !rect)
        return 0;
    frame = parent_of(display, hWnd);
    if (!frame || !XGetWindowAttributes(display, frame, &attributes))
        return 0;
    XTranslateCoordinates(display, frame, attributes.root, 0, 0, &x, &y, &child);
    rect->left = x;
    rect->top = y;
    rect->right = x + attributes.width;
    rect->bottom = y + attributes.height;
    return 1;
}

/* Mono draws no scroll bar in the non-client area: report none. */
int GetScrollBarInfo(Window hWnd, unsigned int idObject, SCROLLBARINFO *info)
{
    (void)hWnd; (void)idObject;
    if (!info)
        return 0;
    memset(&info->rcScrollBar, 0, sizeof(RECT));
    info->dxyLineButton = info->xyThumbTop = info->xyThumbBottom = 0;
    memset(info->rgstate, 0, sizeof(info->rgstate));
    info->rgstate[0] = STATE_SYSTEM_INVISIBLE;
    return 1;
}
