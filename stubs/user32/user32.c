/* Stand-in for the Windows entry points of user32 that norneNo's combo calls, which are not to be
 * had here. Mono loads it for "user32". The cursor position, the mouse buttons' state, a window's
 * rectangle and the NumLock state are read from the X display; the window style, class style and
 * transparency calls are accepted with neutral results. */
#include <X11/Xlib.h>
#include <X11/XKBlib.h>
#include <stdint.h>

typedef struct { int32_t x, y; } POINT;
typedef struct { int32_t left, top, right, bottom; } RECT;

static Display *display;

static int ignore_errors(Display *d, XErrorEvent *e) { (void)d; (void)e; return 0; }

static Display *screen(void)
{
    if (!display) {
        display = XOpenDisplay(NULL);
        XSetErrorHandler(ignore_errors);
    }
    return display;
}

static unsigned int pointer(POINT *at)
{
    Window root, child;
    int rx = 0, ry = 0, wx, wy;
    unsigned int mask = 0;
    Display *d = screen();
    if (d) XQueryPointer(d, DefaultRootWindow(d), &root, &child, &rx, &ry, &wx, &wy, &mask);
    if (at) { at->x = rx; at->y = ry; }
    return mask;
}

int32_t GetCursorPos(POINT *point) { pointer(point); return 1; }

/* The sign bit is set while the button is down: 1 left, 2 right. */
int16_t GetAsyncKeyState(int32_t key)
{
    unsigned int mask = pointer(NULL);
    unsigned int button = key == 1 ? Button1Mask : key == 2 ? Button3Mask : 0;
    return (mask & button) ? (int16_t)0x8000 : 0;
}

/* Only NumLock (144) is read: 1 while it is on. */
int16_t GetKeyState(int32_t key)
{
    unsigned int state = 0;
    Display *d = screen();
    if (key != 144 || !d) return 0;
    XkbGetIndicatorState(d, XkbUseCoreKbd, &state);
    return (state & 2) ? 1 : 0;
}

int32_t GetWindowRect(int32_t hwnd, RECT *rect)
{
    XWindowAttributes attributes;
    Window child;
    int x, y;
    Display *d = screen();
    if (!d || !XGetWindowAttributes(d, (Window)(uint32_t)hwnd, &attributes)) return 0;
    XTranslateCoordinates(d, (Window)(uint32_t)hwnd, DefaultRootWindow(d), 0, 0, &x, &y, &child);
    rect->left = x;
    rect->top = y;
    rect->right = x + attributes.width;
    rect->bottom = y + attributes.height;
    return 1;
}

int32_t GetWindowLongA(int32_t hwnd, int32_t index) { (void)hwnd; (void)index; return 0; }
int32_t SetWindowLongA(int32_t hwnd, int32_t index, int32_t value) { (void)hwnd; (void)index; (void)value; return 0; }
int32_t GetClassLongA(int32_t hwnd, int32_t index) { (void)hwnd; (void)index; return 0; }
int32_t SetClassLongA(int32_t hwnd, int32_t index, int32_t value) { (void)hwnd; (void)index; (void)value; return 0; }
int32_t SetLayeredWindowAttributes(int32_t hwnd, int32_t key, uint8_t alpha, int32_t flags)
{
    (void)hwnd; (void)key; (void)alpha; (void)flags;
    return 1;
}
