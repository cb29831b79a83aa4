/*
 * Stand-in for the Windows user32.dll under Mono on X11: only the functions that the program's
 * WinAPI class declares, doing their work against the X display named by DISPLAY. Window handles
 * are X window ids (Mono's Control.Handle is its client X window). A registered hotkey is grabbed
 * on the root window; when pressed, WM_HOTKEY reaches the registering window as Mono delivers a
 * posted message: a ClientMessage of the "_SWF_PostMessageAtom" atom with hwnd, message, wParam
 * and lParam. What X cannot do (PrintWindow, the PrintScreen key's clipboard image) fails as it
 * does on Windows. Built by .ci/run; Mono finds it through LD_LIBRARY_PATH. Linked with -z nodelete:
 * Mono unloads it at exit while the hotkey listener thread may still be polling in its code.
 */
#include <X11/Xlib.h>
#include <X11/keysym.h>
#include <poll.h>
#include <pthread.h>
#include <stdint.h>

typedef struct { int32_t x, y; } POINT;
typedef struct { int32_t left, top, right, bottom; } RECT;

#define WM_HOTKEY 0x312
#define MOD_ALT 1
#define MOD_CONTROL 2
#define MOD_SHIFT 4
#define MOD_WIN 8
#define MODMASK (ShiftMask | ControlMask | Mod1Mask | Mod4Mask)

static Display *dpy;
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static pthread_t listener;
static int listening, xerror;

static struct { Window hwnd; int id; unsigned int xmods; KeyCode code; } hotkeys[64];
static int nhotkeys;

static int on_error(Display *d, XErrorEvent *e) { (void)d; xerror = e->error_code; return 0; }

/* Opens the display and takes the lock; every entry point runs between enter and leave. */
static int enter(void)
{
    pthread_mutex_lock(&lock);
    if (!dpy) dpy = XOpenDisplay(NULL);
    if (!dpy) { pthread_mutex_unlock(&lock); return 0; }
    return 1;
}

static void leave(void) { pthread_mutex_unlock(&lock); }

/* Runs Xlib calls that may fail without Xlib's default handler ending the process. */
static int (*trap(void))(Display *, XErrorEvent *) { xerror = 0; return XSetErrorHandler(on_error); }
static int untrap(int (*old)(Display *, XErrorEvent *)) { XSync(dpy, False); XSetErrorHandler(old); return xerror == 0; }

static KeySym vk_to_keysym(int vk)
{
    if (vk >= 'A' && vk <= 'Z') return XK_a + (vk - 'A');
    if (vk >= '0' && vk <= '9') return XK_0 + (vk - '0');
    if (vk >= 0x70 && vk <= 0x87) return XK_F1 + (vk - 0x70);
    if (vk >= 0x60 && vk <= 0x69) return XK_KP_0 + (vk - 0x60);
    switch (vk) {
    case 0x08: return XK_BackSpace;  case 0x09: return XK_Tab;      case 0x0D: return XK_Return;
    case 0x10: return XK_Shift_L;    case 0x11: return XK_Control_L; case 0x12: return XK_Alt_L;
    case 0x13: return XK_Pause;      case 0x1B: return XK_Escape;   case 0x20: return XK_space;
    case 0x21: return XK_Prior;      case 0x22: return XK_Next;     case 0x23: return XK_End;
    case 0x24: return XK_Home;       case 0x25: return XK_Left;     case 0x26: return XK_Up;
    case 0x27: return XK_Right;      case 0x28: return XK_Down;     case 0x2C: return XK_Print;
    case 0x2D: return XK_Insert;     case 0x2E: return XK_Delete;   case 0x5B: return XK_Super_L;
    case 0x5C: return XK_Super_R;    case 0xA0: return XK_Shift_L;  case 0xA1: return XK_Shift_R;
    case 0xA2: return XK_Control_L;  case 0xA3: return XK_Control_R; case 0xA4: return XK_Alt_L;
    case 0xA5: return XK_Alt_R;
    }
    return NoSymbol;
}

static unsigned int to_xmods(unsigned int mods)
{
    return (mods & MOD_ALT ? Mod1Mask : 0) | (mods & MOD_CONTROL ? ControlMask : 0) |
           (mods & MOD_SHIFT ? ShiftMask : 0) | (mods & MOD_WIN ? Mod4Mask : 0);
}

/* The grab holds whatever the state of Caps Lock (LockMask) and Num Lock (Mod2Mask). */
static void grab(KeyCode code, unsigned int xmods, int on)
{
    static const unsigned int extra[] = { 0, LockMask, Mod2Mask, LockMask | Mod2Mask };
    Window root = DefaultRootWindow(dpy);
    for (int i = 0; i < 4; i++) {
        if (on) XGrabKey(dpy, code, xmods | extra[i], root, False, GrabModeAsync, GrabModeAsync);
        else XUngrabKey(dpy, code, xmods | extra[i], root);
    }
}

static void post_hotkey(int i)
{
    XEvent ev = { 0 };
    ev.xclient.type = ClientMessage;
    ev.xclient.window = hotkeys[i].hwnd;
    ev.xclient.message_type = XInternAtom(dpy, "_SWF_PostMessageAtom", False);
    ev.xclient.format = 32;
    ev.xclient.data.l[0] = (long)hotkeys[i].hwnd;
    ev.xclient.data.l[1] = WM_HOTKEY;
    ev.xclient.data.l[2] = hotkeys[i].id;
    ev.xclient.data.l[3] = 0;
    XSendEvent(dpy, hotkeys[i].hwnd, False, NoEventMask, &ev);
    XFlush(dpy);
}

static void *listen_keys(void *arg)
{
    (void)arg;
    for (;;) {
        pthread_mutex_lock(&lock);
        while (XPending(dpy)) {
            XEvent ev;
            XNextEvent(dpy, &ev);
            if (ev.type != KeyPress) continue;
            for (int i = 0; i < nhotkeys; i++)
                if (hotkeys[i].code == ev.xkey.keycode && hotkeys[i].xmods == (ev.xkey.state & MODMASK))
                    post_hotkey(i);
        }
        struct pollfd p = { ConnectionNumber(dpy), POLLIN, 0 };
        pthread_mutex_unlock(&lock);
        poll(&p, 1, 100);
    }
    return NULL;
}

int RegisterHotKey(Window hwnd, int id, unsigned int mods, unsigned int vk)
{
    if (!enter()) return 0;
    KeySym sym = vk_to_keysym(vk);
    KeyCode code = sym == NoSymbol ? 0 : XKeysymToKeycode(dpy, sym);
    unsigned int xmods = to_xmods(mods);
    int ok = code != 0 && nhotkeys < 64;
    for (int i = 0; ok && i < nhotkeys; i++)
        if ((hotkeys[i].hwnd == hwnd && hotkeys[i].id == id) || (hotkeys[i].code == code && hotkeys[i].xmods == xmods))
            ok = 0;
    if (ok) {
        int (*old)(Display *, XErrorEvent *) = trap();
        grab(code, xmods, 1);
        ok = untrap(old);
        if (!ok) grab(code, xmods, 0);
    }
    if (ok) {
        hotkeys[nhotkeys].hwnd = hwnd;
        hotkeys[nhotkeys].id = id;
        hotkeys[nhotkeys].xmods = xmods;
        hotkeys[nhotkeys].code = code;
        nhotkeys++;
        if (!listening) listening = pthread_create(&listener, NULL, listen_keys, NULL) == 0;
    }
    leave();
    return ok;
}

int UnregisterHotKey(Window hwnd, int id)
{
    if (!enter()) return 0;
    int ok = 0;
    for (int i = 0; i < nhotkeys; i++) {
        if (hotkeys[i].hwnd != hwnd || hotkeys[i].id != id) continue;
        grab(hotkeys[i].code, hotkeys[i].xmods, 0);
        XFlush(dpy);
        hotkeys[i] = hotkeys[--nhotkeys];
        ok = 1;
        break;
    }
    leave();
    return ok;
}

short GetAsyncKeyState(int vk)
{
    if (!enter()) return 0;
    char keys[32];
    KeySym sym = vk_to_keysym(vk);
    KeyCode code = sym == NoSymbol ? 0 : XKeysymToKeycode(dpy, sym);
    XQueryKeymap(dpy, keys);
    leave();
    return code && (keys[code / 8] & (1 << (code % 8))) ? (short)0x8000 : 0;
}

/* The deepest mapped window that holds the point, or the root window. */
Window WindowFromPoint(POINT pt)
{
    if (!enter()) return 0;
    Window root = DefaultRootWindow(dpy), w = root, child;
    int x, y;
    while (XTranslateCoordinates(dpy, root, w, pt.x, pt.y, &x, &y, &child) && child != None)
        w = child;
    leave();
    return w;
}

/* GA_PARENT (1) gives the parent; GA_ROOT (2) and GA_ROOTOWNER (3) the top-level window. */
Window GetAncestor(Window hwnd, unsigned int flags)
{
    if (!enter()) return 0;
    Window root = DefaultRootWindow(dpy), parent = hwnd, r, *children;
    unsigned int n;
    int (*old)(Display *, XErrorEvent *) = trap();
    while (hwnd != root && XQueryTree(dpy, hwnd, &r, &parent, &children, &n)) {
        if (children) XFree(children);
        if (flags == 1 || parent == root) break;
        hwnd = parent;
    }
    int ok = untrap(old);
    leave();
    return !ok ? 0 : flags == 1 ? parent : hwnd;
}

/* The window with the keyboard focus; while the focus follows the pointer (PointerRoot), the
 * top-level window under the pointer. */
Window GetForegroundWindow(void)
{
    if (!enter()) return 0;
    Window focus, root, child = None;
    int revert, rx, ry, x, y;
    unsigned int mask;
    XGetInputFocus(dpy, &focus, &revert);
    if (focus == PointerRoot) {
        XQueryPointer(dpy, DefaultRootWindow(dpy), &root, &child, &rx, &ry, &x, &y, &mask);
        focus = child;
    }
    leave();
    return focus;
}

static int window_rect(Window hwnd, RECT *rect, int screen)
{
    if (!enter()) return 0;
    XWindowAttributes a;
    Window child;
    int x = 0, y = 0;
    int (*old)(Display *, XErrorEvent *) = trap();
    int ok = XGetWindowAttributes(dpy, hwnd, &a);
    if (ok && screen) XTranslateCoordinates(dpy, hwnd, DefaultRootWindow(dpy), 0, 0, &x, &y, &child);
    ok = untrap(old) && ok;
    leave();
    if (!ok) return 0;
    rect->left = x;
    rect->top = y;
    rect->right = x + a.width;
    rect->bottom = y + a.height;
    return 1;
}

int GetWindowRect(Window hwnd, RECT *rect) { return window_rect(hwnd, rect, 1); }

/* X has no frame inside a window, so the client area is the whole window. */
int GetClientRect(Window hwnd, RECT *rect) { return window_rect(hwnd, rect, 0); }

int ClientToScreen(Window hwnd, POINT *pt)
{
    if (!enter()) return 0;
    Window child;
    int x, y;
    int (*old)(Display *, XErrorEvent *) = trap();
    XTranslateCoordinates(dpy, hwnd, DefaultRootWindow(dpy), pt->x, pt->y, &x, &y, &child);
    int ok = untrap(old);
    leave();
    if (ok) { pt->x = x; pt->y = y; }
    return ok;
}

/* X cannot ask a window to paint itself into another surface: fails as on Windows. */
int PrintWindow(Window hwnd, void *hdc, unsigned int flags) { (void)hwnd; (void)hdc; (void)flags; return 0; }

/* No key reaches a PrintScreen handler here, so the clipboard gets no image. */
void keybd_event(unsigned char vk, unsigned char scan, unsigned int flags, void *extra)
{
    (void)vk; (void)scan; (void)flags; (void)extra;
}
