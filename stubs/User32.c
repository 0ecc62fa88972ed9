/* Stand-in for Windows' User32.dll, holding only GetLastInputInfo for idletracker.cs; Mono
 * loads it as libUser32.so. X's screen-saver extension tells how long the user has been idle,
 * and dwTime is set so that Environment.TickCount (the monotonic clock in ms) - dwTime is that
 * idle time. It returns false when there is no X display. */
#include <time.h>
#include <X11/Xlib.h>
#include <X11/extensions/scrnsaver.h>

typedef struct {
    int cbSize;
    int dwTime;
} LASTINPUTINFO;

int GetLastInputInfo(LASTINPUTINFO *lii)
{
    static Display *display;
    static XScreenSaverInfo *info;
    struct timespec ts;
    if (!display && !(display = XOpenDisplay(NULL))) return 0;
    if (!info) info = XScreenSaverAllocInfo();
    if (!XScreenSaverQueryInfo(display, DefaultRootWindow(display), info)) return 0;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    lii->dwTime = (int)((unsigned)(ts.tv_sec * 1000 + ts.tv_nsec / 1000000) - (unsigned)info->idle);
    return 1;
}
