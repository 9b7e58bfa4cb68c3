/*
 * Stand-in for the Windows DLLs dwmapi, user32, gdi32 and uxtheme, which are not on Linux.
 * A plain replacement built as libwinapi.so: ElroDorFixedForms.dll.config maps the four DLL names
 * (and dwmapi's ordinals #127 and #131) onto it under Mono. It answers the calls the form
 * library makes as the host would, doing no more than the code needs:
 * - DWM keeps the composition state (off at start) and the last colorization parameters set,
 *   and accepts frame and blur calls;
 * - GetWindowDC gives a device context on the window itself: under Mono an HDC is a libgdiplus
 *   Graphics, made here on the X window (libX11 and libgdiplus are loaded with dlopen), and
 *   ReleaseDC deletes it;
 * - GetClientRect gives the window's client size;
 * - the GDI and theme calls succeed and draw nothing; ReleaseCapture and SendMessage are accepted.
 */
#include <dlfcn.h>
#include <stdint.h>
#include <stddef.h>
#include <string.h>

typedef struct { int Left, Top, Right, Bottom; } RECT;
typedef struct { int Left, Right, Top, Bottom; } MARGINS;
typedef struct {
    unsigned int Color1, Color2, Intensity, AfterGlowBalance, BlurBalance, GlassReflectionIntensity, Opaque;
} COLORIZATION_PARAMS;

static int composition;
static COLORIZATION_PARAMS colorization;
static intptr_t last_handle = 0x1000;

/* A new handle for a GDI object that is never drawn on. */
static void *new_handle(void) { return (void *)++last_handle; }

/* dwmapi */
int DwmIsCompositionEnabled(int *enabled) { *enabled = composition; return 0; }
int DwmEnableComposition(unsigned int action) { composition = action != 0; return 0; }
int DwmExtendFrameIntoClientArea(void *hwnd, const MARGINS *margins) { return 0; }
int DwmEnableBlurBehindWindow(void *hwnd, const void *blur_behind) { return 0; }
int DwmGetColorizationParameters(COLORIZATION_PARAMS *params) { *params = colorization; return 0; }
int DwmSetColorizationParameters(const COLORIZATION_PARAMS *params, unsigned int unknown) { colorization = *params; return 0; }

/* The X display and the libgdiplus/libX11 functions GetWindowDC, ReleaseDC and GetClientRect use. */
static void *display;
static int (*create_from_drawable)(unsigned long, void *, void **);
static int (*delete_graphics)(void *);
static int (*get_geometry)(void *, unsigned long, unsigned long *, int *, int *, unsigned int *, unsigned int *, unsigned int *, unsigned int *);

static int open_display(void)
{
    if (display) return 1;
    void *x11 = dlopen("libX11.so.6", RTLD_NOW | RTLD_GLOBAL);
    void *gdiplus = dlopen("libgdiplus.so.0", RTLD_NOW | RTLD_GLOBAL);
    if (!x11 || !gdiplus) return 0;
    void *(*open)(const char *) = (void *(*)(const char *))dlsym(x11, "XOpenDisplay");
    get_geometry = dlsym(x11, "XGetGeometry");
    create_from_drawable = dlsym(gdiplus, "GdipCreateFromXDrawable_linux");
    delete_graphics = dlsym(gdiplus, "GdipDeleteGraphics");
    if (!open || !get_geometry || !create_from_drawable || !delete_graphics) return 0;
    display = open(NULL);
    return display != NULL;
}

/* user32 */
int64_t GetWindowDC(void *hwnd)
{
    void *graphics = NULL;
    if (!open_display() || create_from_drawable((unsigned long)(uintptr_t)hwnd, display, &graphics) != 0) return 0;
    return (int64_t)(intptr_t)graphics;
}
int ReleaseDC(void *hwnd, void *hdc)
{
    return hdc && open_display() && delete_graphics(hdc) == 0;
}
int GetClientRect(void *hwnd, RECT *rect)
{
    unsigned long root;
    int x, y;
    unsigned int width, height, border, depth;
    if (!open_display() || !get_geometry(display, (unsigned long)(uintptr_t)hwnd, &root, &x, &y, &width, &height, &border, &depth)) return 0;
    rect->Left = 0;
    rect->Top = 0;
    rect->Right = (int)width;
    rect->Bottom = (int)height;
    return 1;
}
int ReleaseCapture(void) { return 1; }
intptr_t SendMessageW(void *hwnd, unsigned int msg, intptr_t wparam, intptr_t lparam) { return 0; }

/* gdi32 */
void *CreateRectRgn(int left, int top, int right, int bottom) { return new_handle(); }
void *SelectObject(void *hdc, void *object) { return new_handle(); }
int DeleteObject(void *object) { return 1; }
void *CreateCompatibleDC(void *hdc) { return new_handle(); }
void *CreateDIBSection(void *hdc, const void *info, unsigned int usage, void *bits, void *section, unsigned int offset) { return new_handle(); }
int BitBlt(void *hdc, int x, int y, int cx, int cy, void *src, int x1, int y1, unsigned int rop) { return 1; }
int DeleteDC(void *hdc) { return 1; }

/* uxtheme: the text is neither measured nor drawn. */
int GetThemeTextExtent(void *theme, void *hdc, int part, int state, const void *text, int count, unsigned int flags, const RECT *bounding, RECT *extent)
{
    memset(extent, 0, sizeof *extent);
    return 0;
}
int DrawThemeTextEx(void *theme, void *hdc, int part, int state, const void *text, int count, unsigned int flags, RECT *rect, const void *options) { return 0; }
int SetWindowThemeAttribute(void *hwnd, int attribute, const void *value, unsigned int size) { return 0; }
