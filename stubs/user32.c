/* Stand-in for user32's GetKeyState (Windows only), built as libuser32.so beside USBremove.exe.
   For VK_CONTROL it reports whether a Control key is down on the X display (XQueryKeymap):
   the high bit set, so a negative short, when it is. */
#include <X11/Xlib.h>
#include <X11/keysym.h>

#define VK_CONTROL 0x11

static int isDown(Display *display, const char *keys, KeySym symbol)
{
    KeyCode code = XKeysymToKeycode(display, symbol);
    return code != 0 && (keys[code / 8] & (1 << (code % 8)));
}

short GetKeyState(int virtualKey)
{
    static Display *display;
    char keys[32];

    if (virtualKey != VK_CONTROL)
        return 0;
    if (display == NULL && (display = XOpenDisplay(NULL)) == NULL)
        return 0;
    XQueryKeymap(display, keys);
    return isDown(display, keys, XK_Control_L) || isDown(display, keys, XK_Control_R) ? (short)0xFF80 : 0;
}
