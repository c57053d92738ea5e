/*
 * Stand-in for the Windows user32 window functions that the suite declares (Declare ... Lib "user32",
 * DllImport("user32")), built into libuser32.so by stubs/win32/win32.targets and copied beside every
 * program. Under Mono the windows are not Windows windows, so these answer plainly with what a
 * successful call gives: the window is where the caller wants it, has no parent, is not minimized,
 * and every window belongs to the calling thread. The foreground and focus windows are the last
 * ones the caller set.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>
#include <string.h>
#include <unistd.h>

static intptr_t foreground_window, focus_window;

/* The windows of a host program that the caller looks for by class and title: 028's Revit stand-in
   registers Revit's ribbon frame and view windows (CreateStandInWindow). ShowWindow on one goes to the
   host's handler; gdi32's BitBlt asks the host for its picture. */
struct window { intptr_t handle, parent; int width, height; char class_name[64], title[260]; };
static struct window windows[256];
static int window_count;
static void (*show_handler)(intptr_t hWnd, int nCmdShow);

intptr_t CreateStandInWindow(intptr_t parent, const char *className, const char *title, int width, int height)
{
    if (window_count == 256) return 0;
    struct window *w = &windows[window_count];
    w->handle = 0x20000 + window_count++;
    w->parent = parent; w->width = width; w->height = height;
    strncpy(w->class_name, className, sizeof w->class_name - 1);
    strncpy(w->title, title, sizeof w->title - 1);
    return w->handle;
}

void DestroyStandInWindow(intptr_t hWnd)
{
    for (int i = 0; i < window_count; i++) if (windows[i].handle == hWnd) windows[i].handle = windows[i].parent = 0;
}

void SetStandInShowHandler(void (*show)(intptr_t, int))
{
    show_handler = show;
}

static struct window *find_window(intptr_t hWnd)
{
    for (int i = 0; hWnd && i < window_count; i++) if (windows[i].handle == hWnd) return &windows[i];
    return NULL;
}

static void narrow(const uint16_t *wide, char *text, int max)
{
    int n = 0;
    while (wide && wide[n] && n < max - 1) { text[n] = (char)wide[n]; n++; }
    text[n] = 0;
}

int SetWindowPos(intptr_t hWnd, intptr_t hWndInsertAfter, int X, int Y, int cx, int cy, unsigned int uFlags)
{
    (void)hWnd; (void)hWndInsertAfter; (void)X; (void)Y; (void)cx; (void)cy; (void)uFlags;
    return 1;
}

int BringWindowToTop(intptr_t hWnd)
{
    (void)hWnd;
    return 1;
}

/* Nonzero: the window was visible before. */
int ShowWindow(intptr_t hWnd, int nCmdShow)
{
    if (show_handler && find_window(hWnd)) show_handler(hWnd, nCmdShow);
    return 1;
}

int IsIconic(intptr_t hWnd)
{
    (void)hWnd;
    return 0;
}

intptr_t GetForegroundWindow(void)
{
    return foreground_window;
}

int SetForegroundWindow(intptr_t hWnd)
{
    foreground_window = hWnd;
    return 1;
}

/* Returns the window that had the focus before. */
intptr_t SetFocus(intptr_t hWnd)
{
    intptr_t previous = focus_window;
    focus_window = hWnd;
    return previous;
}

/* The callers declare the second parameter as a value (always 0), so no process id is written. */
unsigned int GetWindowThreadProcessId(intptr_t hWnd, unsigned int lpdwProcessId)
{
    (void)hWnd; (void)lpdwProcessId;
    return (unsigned int)gettid();
}

int AttachThreadInput(intptr_t idAttach, intptr_t idAttachTo, int fAttach)
{
    (void)idAttach; (void)idAttachTo; (void)fAttach;
    return 1;
}

intptr_t GetParent(intptr_t hWnd)
{
    struct window *w = find_window(hWnd);
    return w ? w->parent : 0;
}

/* No window long is kept: the value is 0, and setting one returns the previous value, 0. */
long GetWindowLongA(intptr_t hWnd, int nIndex)
{
    (void)hWnd; (void)nIndex;
    return 0;
}

long SetWindowLongA(intptr_t hWnd, int nIndex, intptr_t dwNewLong)
{
    (void)hWnd; (void)nIndex; (void)dwNewLong;
    return 0;
}

/* 028 (the Revit add-in) looks for Revit's own windows: only those that a host registered are found,
   with their text and class name; other windows have none. Mono loads the A or W name according to the
   declaration's character set. */
static int copy_text(const char *source, char *text, uint16_t *wide, int max)
{
    int n = 0;
    while (source && source[n] && n < max - 1) { if (text) text[n] = source[n]; else wide[n] = (unsigned char)source[n]; n++; }
    if (max > 0) { if (text) text[n] = 0; else wide[n] = 0; }
    return n;
}

static const char *text_of(intptr_t hWnd, int className)
{
    struct window *w = find_window(hWnd);
    return !w ? NULL : className ? w->class_name : w->title;
}

int GetWindowTextLengthA(intptr_t hWnd) { return (int)strlen(text_of(hWnd, 0) ? text_of(hWnd, 0) : ""); }
int GetWindowTextLengthW(intptr_t hWnd) { return GetWindowTextLengthA(hWnd); }
int GetWindowTextA(intptr_t hWnd, char *text, int max) { return copy_text(text_of(hWnd, 0), text, NULL, max); }
int GetWindowTextW(intptr_t hWnd, uint16_t *text, int max) { return copy_text(text_of(hWnd, 0), NULL, text, max); }
int GetClassNameA(intptr_t hWnd, char *name, int max) { return copy_text(text_of(hWnd, 1), name, NULL, max); }
int GetClassNameW(intptr_t hWnd, uint16_t *name, int max) { return copy_text(text_of(hWnd, 1), NULL, name, max); }

/* The children of the window and their children in turn, until the callback answers 0. */
int EnumChildWindows(intptr_t hWndParent, int (*callback)(intptr_t, intptr_t), intptr_t lParam)
{
    for (int i = 0; i < window_count; i++)
    {
        intptr_t p = windows[i].parent;
        while (p && p != hWndParent) { struct window *w = find_window(p); p = w ? w->parent : 0; }
        if (windows[i].handle && p && !callback(windows[i].handle, lParam)) break;
    }
    return 1;
}

intptr_t GetTopWindow(intptr_t hWnd) { (void)hWnd; return 0; }

intptr_t SendMessageA(intptr_t hWnd, unsigned int msg, intptr_t wParam, intptr_t lParam)
{
    (void)hWnd; (void)msg; (void)wParam; (void)lParam;
    return 0;
}

intptr_t SendMessageW(intptr_t hWnd, unsigned int msg, intptr_t wParam, intptr_t lParam)
{
    return SendMessageA(hWnd, msg, wParam, lParam);
}

/* The next child of the parent after the given one whose class and title fit (a null one fits any). */
intptr_t FindWindowExA(intptr_t parent, intptr_t after, const char *className, const char *title)
{
    struct window *a = find_window(after);
    for (int i = a ? (int)(a - windows) + 1 : 0; i < window_count; i++)
        if (windows[i].handle && windows[i].parent == parent && (!className || !strcmp(className, windows[i].class_name))
            && (!title || !strcmp(title, windows[i].title)))
            return windows[i].handle;
    return 0;
}

intptr_t FindWindowExW(intptr_t parent, intptr_t after, const void *className, const void *title)
{
    char c[64], t[260];
    narrow(className, c, sizeof c);
    narrow(title, t, sizeof t);
    return FindWindowExA(parent, after, className ? c : NULL, title ? t : NULL);
}

/* The window's size at the screen's top-left corner (left, top, right, bottom); empty for others. */
int GetWindowRect(intptr_t hWnd, int *rect)
{
    struct window *w = find_window(hWnd);
    memset(rect, 0, 4 * sizeof(int));
    if (w) { rect[2] = w->width; rect[3] = w->height; }
    return 1;
}

/* A registered window's device context is the window itself (gdi32's BitBlt takes its picture). */
intptr_t GetDC(intptr_t hWnd) { return find_window(hWnd) ? hWnd : 0; }
int ReleaseDC(intptr_t hWnd, intptr_t hDC) { (void)hWnd; (void)hDC; return 1; }
intptr_t GetWindowLongPtrA(intptr_t hWnd, int nIndex) { (void)hWnd; (void)nIndex; return 0; }
intptr_t GetWindowLongPtrW(intptr_t hWnd, int nIndex) { (void)hWnd; (void)nIndex; return 0; }

/* Under Mono an icon handle from Bitmap.GetHicon is a GDI+ image of libgdiplus, which DestroyIcon frees. */
int DestroyIcon(intptr_t hIcon)
{
    static void *library;
    int (*dispose)(void *);
    if (!library) library = dlopen("libgdiplus.so.0", RTLD_LAZY);
    dispose = library ? (int (*)(void *))dlsym(library, "GdipDisposeImage") : 0;
    return hIcon && dispose && dispose((void *)hIcon) == 0;
}
