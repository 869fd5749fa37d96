/* Stand-in for the six user32 functions CaldeRa calls (Module1.SetForm, Form1.ChangeWallPaper),
   which Mono lacks. Under Mono a window handle is an X11 window id, so the window calls do the
   work with Xlib; there is no desktop to paint, so the wallpaper is reported on standard error.
   Build: gcc -shared -fPIC -o libuser32.so user32.c -lX11 */
#include <stdio.h>
#include <X11/Xlib.h>

typedef struct { int left, top, right, bottom; } RECT;

static Display *display(void) {
    static Display *d;
    if (!d) d = XOpenDisplay(NULL);
    return d;
}

int GetClientRect(int hwnd, RECT *r) {
    Window root;
    int x, y;
    unsigned int w, h, border, depth;
    r->left = r->top = r->right = r->bottom = 0;
    if (!display() || !XGetGeometry(display(), hwnd, &root, &x, &y, &w, &h, &border, &depth)) return 0;
    r->right = w;
    r->bottom = h;
    return 1;
}

/* GetWindowLongA and SetWindowLongA keep the values set, by window and index. */
static struct { int hwnd, index, value; } longs[64];
static int nlongs;

static int *slot(int hwnd, int index) {
    for (int i = 0; i < nlongs; i++)
        if (longs[i].hwnd == hwnd && longs[i].index == index) return &longs[i].value;
    if (nlongs == 64) return NULL;
    longs[nlongs].hwnd = hwnd;
    longs[nlongs].index = index;
    longs[nlongs].value = 0;
    return &longs[nlongs++].value;
}

int GetWindowLongA(int hwnd, int index) {
    int *v = slot(hwnd, index);
    return v ? *v : 0;
}

int SetWindowLongA(int hwnd, int index, int value) {
    int *v = slot(hwnd, index), old = v ? *v : 0;
    if (v) *v = value;
    return old;
}

int SetParent(int child, int parent) {
    if (!display()) return 0;
    XReparentWindow(display(), child, parent, 0, 0);
    XSync(display(), False);
    return 1;
}

#define SWP_SHOWWINDOW 0x40
int SetWindowPos(int hwnd, int after, int x, int y, int cx, int cy, int flags) {
    if (!display()) return 0;
    XMoveResizeWindow(display(), hwnd, x, y, cx, cy);
    if (flags & SWP_SHOWWINDOW) XMapRaised(display(), hwnd);
    XSync(display(), False);
    return 1;
}

#define SPI_SETDESKWALLPAPER 20
int SystemParametersInfo(int action, int param, const char *value, int winini) {
    if (action != SPI_SETDESKWALLPAPER) return 0;
    fprintf(stderr, "SystemParametersInfo: wallpaper %s\n", value);
    return 1;
}
