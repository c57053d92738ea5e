/*
 * Stand-in for the Windows user32 window functions that the suite declares (Declare ... Lib "user32",
 * DllImport("user32")), built into libuser32.so by stubs/win32/win32.targets and copied beside every
 * program. Under Mono the windows are not Windows windows, so these answer plainly with what a
 * successful call gives: the window is where the caller wants it, has no parent, is not minimized,
 * and every window belongs to the calling thread. The foreground and focus windows are the last
 * ones the caller set.
 */
#define _GNU_SOURCE
#include <stdint.h>
#include <string.h>
#include <unistd.h>

static intptr_t foreground_window, focus_window;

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
    (void)hWnd; (void)nCmdShow;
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
    (void)hWnd;
    return 0;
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

/* 028 (the Revit add-in) looks for Revit's own windows: no native window is modelled here, so none is
   found, no text or class name is given, and enumeration calls back no window. Mono loads the A or W
   name according to the declaration's character set. */
int GetWindowTextLengthA(intptr_t hWnd) { (void)hWnd; return 0; }
int GetWindowTextLengthW(intptr_t hWnd) { (void)hWnd; return 0; }

int GetWindowTextA(intptr_t hWnd, char *text, int max)
{
    (void)hWnd;
    if (max > 0) text[0] = 0;
    return 0;
}

int GetWindowTextW(intptr_t hWnd, uint16_t *text, int max)
{
    (void)hWnd;
    if (max > 0) text[0] = 0;
    return 0;
}

int GetClassNameA(intptr_t hWnd, char *name, int max) { return GetWindowTextA(hWnd, name, max); }
int GetClassNameW(intptr_t hWnd, uint16_t *name, int max) { return GetWindowTextW(hWnd, name, max); }

int EnumChildWindows(intptr_t hWndParent, int (*callback)(intptr_t, intptr_t), intptr_t lParam)
{
    (void)hWndParent; (void)callback; (void)lParam;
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

intptr_t FindWindowExA(intptr_t parent, intptr_t after, const char *className, const char *title)
{
    (void)parent; (void)after; (void)className; (void)title;
    return 0;
}

intptr_t FindWindowExW(intptr_t parent, intptr_t after, const void *className, const void *title)
{
    (void)parent; (void)after; (void)className; (void)title;
    return 0;
}

/* An empty rectangle (left, top, right, bottom). */
int GetWindowRect(intptr_t hWnd, int *rect)
{
    (void)hWnd;
    memset(rect, 0, 4 * sizeof(int));
    return 1;
}

intptr_t GetDC(intptr_t hWnd) { (void)hWnd; return 0; }
int ReleaseDC(intptr_t hWnd, intptr_t hDC) { (void)hWnd; (void)hDC; return 1; }
intptr_t GetWindowLongPtrA(intptr_t hWnd, int nIndex) { (void)hWnd; (void)nIndex; return 0; }
intptr_t GetWindowLongPtrW(intptr_t hWnd, int nIndex) { (void)hWnd; (void)nIndex; return 0; }
