/*
 * Stand-in for the Windows gdi32 functions with which 028 (the Revit add-in) takes the picture of a
 * window (DllImport("gdi32")), built into libgdi32.so by stubs/win32/win32.targets. Under Mono a bitmap
 * handle is a GDI+ bitmap of libgdiplus (Image.FromHbitmap copies it), so a compatible bitmap is one of
 * those, and BitBlt from a window's device context (user32's GetDC gives the window itself) draws the
 * picture that the host's paint handler gives for the window (SetStandInPaintHandler) into it.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>

static intptr_t (*paint_handler)(intptr_t hWnd);
static void *bitmaps[64];
static intptr_t selected[64];
static int in_use[64];

void SetStandInPaintHandler(intptr_t (*paint)(intptr_t))
{
    paint_handler = paint;
}

static void *gdiplus(const char *name)
{
    static void *library;
    if (!library) library = dlopen("libgdiplus.so.0", RTLD_LAZY);
    return library ? dlsym(library, name) : 0;
}

/* A memory device context: 1 + its index; it holds the bitmap selected into it. */
intptr_t CreateCompatibleDC(intptr_t hdc)
{
    (void)hdc;
    for (int i = 0; i < 64; i++) if (!in_use[i]) { in_use[i] = 1; selected[i] = 0; return i + 1; }
    return 0;
}

intptr_t CreateCompatibleBitmap(intptr_t hdc, int width, int height)
{
    int (*create)(int, int, int, int, void *, void **) = gdiplus("GdipCreateBitmapFromScan0");
    void *bitmap = 0;
    (void)hdc;
    if (!create || width <= 0 || height <= 0 || create(width, height, 0, 0x26200A /* 32bpp ARGB */, 0, &bitmap) != 0) return 0;
    for (int i = 0; i < 64; i++) if (!bitmaps[i]) { bitmaps[i] = bitmap; return (intptr_t)bitmap; }
    return 0;
}

/* Returns the object selected before; a new memory device context holds a stock bitmap (-1). */
intptr_t SelectObject(intptr_t hdc, intptr_t object)
{
    if (hdc < 1 || hdc > 64 || !in_use[hdc - 1]) return 0;
    intptr_t previous = selected[hdc - 1] ? selected[hdc - 1] : -1;
    selected[hdc - 1] = object == -1 ? 0 : object;
    return previous;
}

int BitBlt(intptr_t hdcDest, int x, int y, int width, int height, intptr_t hdcSrc, int xSrc, int ySrc, int rop)
{
    int (*context)(void *, void **) = gdiplus("GdipGetImageGraphicsContext");
    int (*draw)(void *, void *, int, int) = gdiplus("GdipDrawImageI");
    int (*release)(void *) = gdiplus("GdipDeleteGraphics");
    int (*dispose)(void *) = gdiplus("GdipDisposeImage");
    void *graphics = 0, *picture;
    (void)width; (void)height; (void)rop;
    if (hdcDest < 1 || hdcDest > 64 || !in_use[hdcDest - 1] || !selected[hdcDest - 1] || !paint_handler || !context) return 0;
    picture = (void *)paint_handler(hdcSrc);
    if (!picture) return 0;
    int ok = context((void *)selected[hdcDest - 1], &graphics) == 0 && draw(graphics, picture, x - xSrc, y - ySrc) == 0;
    if (graphics) release(graphics);
    dispose(picture);
    return ok;
}

/* A bitmap is freed once; other objects and a second call are refused. */
int DeleteObject(intptr_t object)
{
    int (*dispose)(void *) = gdiplus("GdipDisposeImage");
    for (int i = 0; i < 64; i++)
        if (object && bitmaps[i] == (void *)object) { bitmaps[i] = 0; dispose((void *)object); return 1; }
    return 0;
}

int DeleteDC(intptr_t hdc)
{
    if (hdc < 1 || hdc > 64 || !in_use[hdc - 1]) return 0;
    selected[hdc - 1] = in_use[hdc - 1] = 0;
    return 1;
}
