/* Stand-in for USER32.DLL's mouse_event (Windows only), joined in by Mono's dllmap
 * (src/App.config). Like the real one it synthesizes the left button's press and release at the
 * cursor (flags 2 and 4; the program sends them to flush pending clicks before a dialog), here
 * through the X server's XTEST extension, loaded at run time. Without a display it does nothing. */
#include <dlfcn.h>
#define LEFTDOWN 0x2
#define LEFTUP 0x4
typedef void *(*open_fn)(const char *);
typedef int (*button_fn)(void *, unsigned int, int, unsigned long);
typedef int (*flush_fn)(void *);

void mouse_event(int flags, int dx, int dy, int data, int extra) {
    static void *display;
    static button_fn button;
    static flush_fn flush;
    (void)dx; (void)dy; (void)data; (void)extra;
    if (!display) {
        void *x11 = dlopen("libX11.so.6", RTLD_LAZY), *xtst = dlopen("libXtst.so.6", RTLD_LAZY);
        if (!x11 || !xtst) return;
        open_fn open = (open_fn)dlsym(x11, "XOpenDisplay");
        button = (button_fn)dlsym(xtst, "XTestFakeButtonEvent");
        flush = (flush_fn)dlsym(x11, "XFlush");
        if (!open || !button || !flush || !(display = open(0))) return;
    }
    if (flags & LEFTDOWN) button(display, 1, 1, 0);
    if (flags & LEFTUP) button(display, 1, 0, 0);
    flush(display);
}
