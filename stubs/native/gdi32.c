/*
 * Stand-in for the Windows API DLLs (see ftwin32.h): gdi32 and the device-context calls of user32,
 * enough for pixels and the outlines the parts draw. A window DC reads the screen (the X root
 * window) where the window is; a memory DC draws into its selected bitmap. Bitmaps are libgdiplus
 * bitmaps, which is what Mono's System.Drawing takes as an HBITMAP (Bitmap.GetHbitmap), so a
 * .NET bitmap can be selected into a memory DC.
 */
#include "ftwin32.h"
#include <dlfcn.h>
#include <pthread.h>
#include <stdlib.h>
#include <string.h>

/* ---- libgdiplus ------------------------------------------------------------------------------- */

/* BitmapData as libgdiplus fills it: the public fields, then private ones it also writes. */
typedef struct { UINT Width, Height; int Stride; int PixelFormat; void *Scan0; uintptr_t Reserved; char priv[256]; } GpBitmapData;
typedef struct { int X, Y, Width, Height; } GpRect;

#define PixelFormat32bppARGB 0x0026200A
#define ImageLockModeRead 1
#define ImageLockModeWrite 2

static struct {
    void *lib;
    int (*Startup)(uintptr_t *, const void *, void *);
    int (*CreateFromScan0)(int, int, int, int, void *, void **);
    int (*Lock)(void *, const GpRect *, UINT, int, GpBitmapData *);
    int (*Unlock)(void *, GpBitmapData *);
    int (*GetPixel)(void *, int, int, UINT *);
    int (*SetPixel)(void *, int, int, UINT);
    int (*Width)(void *, UINT *);
    int (*Height)(void *, UINT *);
    int (*Dispose)(void *);
} gp;

static int gp_load(void)
{
    static pthread_mutex_t m = PTHREAD_MUTEX_INITIALIZER;
    pthread_mutex_lock(&m);
    if (!gp.lib) {
        void *lib = dlopen("libgdiplus.so.0", RTLD_NOW | RTLD_GLOBAL);
        if (lib) {
            gp.Startup = dlsym(lib, "GdiplusStartup");
            gp.CreateFromScan0 = dlsym(lib, "GdipCreateBitmapFromScan0");
            gp.Lock = dlsym(lib, "GdipBitmapLockBits");
            gp.Unlock = dlsym(lib, "GdipBitmapUnlockBits");
            gp.GetPixel = dlsym(lib, "GdipBitmapGetPixel");
            gp.SetPixel = dlsym(lib, "GdipBitmapSetPixel");
            gp.Width = dlsym(lib, "GdipGetImageWidth");
            gp.Height = dlsym(lib, "GdipGetImageHeight");
            gp.Dispose = dlsym(lib, "GdipDisposeImage");
            struct { UINT version; void *callback; BOOL noThread; BOOL noCodecs; } in = { 1, NULL, FALSE, FALSE };
            uintptr_t token;
            if (gp.Startup) gp.Startup(&token, &in, NULL);
            gp.lib = lib;
        }
    }
    pthread_mutex_unlock(&m);
    return gp.lib != NULL;
}

static int bmp_size(void *bmp, int *w, int *h)
{
    UINT uw = 0, uh = 0;
    if (!bmp || !gp_load() || gp.Width(bmp, &uw) != 0 || gp.Height(bmp, &uh) != 0) return 0;
    *w = (int)uw;
    *h = (int)uh;
    return 1;
}

/* ---- GDI objects ------------------------------------------------------------------------------- */

enum { K_FREE = 0, K_WINDOW_DC, K_MEMORY_DC, K_BRUSH, K_PEN, K_REGION, K_STOCK_BITMAP, K_FONT };

typedef struct {
    int kind;
    int stock;
    Window win;         /* window DC: the window (0 = screen) */
    int whole;          /* window DC of GetWindowDC (origin at the outer rectangle) */
    void *bitmap;       /* memory DC: selected libgdiplus bitmap */
    HANDLE brush, pen;
    COLORREF color;     /* brush / pen colour */
    RECT rect;          /* region */
} gdiobj;

#define GDI_BASE 0x00D00000u
#define GDI_MAX 4096

static gdiobj g_obj[GDI_MAX];
static pthread_mutex_t g_gdi = PTHREAD_RECURSIVE_MUTEX_INITIALIZER_NP;

static gdiobj *obj(HANDLE h)
{
    uint32_t v = (uint32_t)h;
    if ((uintptr_t)h > 0xFFFFFFFFu || v < GDI_BASE || v >= GDI_BASE + GDI_MAX) return NULL;
    gdiobj *o = &g_obj[v - GDI_BASE];
    return o->kind == K_FREE ? NULL : o;
}

static HANDLE new_obj(int kind)
{
    pthread_mutex_lock(&g_gdi);
    for (int i = 1; i < GDI_MAX; i++)
        if (g_obj[i].kind == K_FREE) {
            memset(&g_obj[i], 0, sizeof(gdiobj));
            g_obj[i].kind = kind;
            pthread_mutex_unlock(&g_gdi);
            return GDI_BASE + (HANDLE)i;
        }
    pthread_mutex_unlock(&g_gdi);
    ft_set_error(ERROR_NOT_ENOUGH_MEMORY);
    return 0;
}

static HANDLE stock_bitmap(void)
{
    pthread_mutex_lock(&g_gdi);
    g_obj[0].kind = K_STOCK_BITMAP;
    g_obj[0].stock = 1;
    pthread_mutex_unlock(&g_gdi);
    return GDI_BASE;
}

/* A handle that is no GDI object of this table is a libgdiplus bitmap. */
static void *as_bitmap(HANDLE h)
{
    if (obj(h) || h < 0x10000 || (h & 7)) return NULL;
    return (void *)h;
}

/* Origin of a DC in screen coordinates. */
static void dc_origin(gdiobj *dc, int *x, int *y)
{
    *x = *y = 0;
    if (dc->kind != K_WINDOW_DC || !dc->win || !ft_lock()) return;
    RECT r;
    Window w = dc->whole ? ft_frame(dc->win) : dc->win;
    if (ft_root_rect(w, &r)) { *x = r.left; *y = r.top; }
    ft_unlock();
}

/* ---- pixels ------------------------------------------------------------------------------------- */

/* The screen rectangle (x, y, w, h) as 0xAARRGGBB pixels; outside the screen: black. */
static uint32_t *capture_screen(int x, int y, int w, int h)
{
    uint32_t *px = calloc((size_t)w * h, 4);
    for (int i = 0; i < w * h; i++) px[i] = 0xFF000000;
    Display *d = ft_lock();
    if (!d) return px;
    int sw = DisplayWidth(d, DefaultScreen(d)), sh = DisplayHeight(d, DefaultScreen(d));
    int x0 = x < 0 ? 0 : x, y0 = y < 0 ? 0 : y;
    int x1 = x + w > sw ? sw : x + w, y1 = y + h > sh ? sh : y + h;
    if (x1 > x0 && y1 > y0) {
        XImage *img = XGetImage(d, ft_root(), x0, y0, x1 - x0, y1 - y0, AllPlanes, ZPixmap);
        if (img) {
            int fast = img->bits_per_pixel == 32 && img->red_mask == 0xFF0000 && img->green_mask == 0xFF00 && img->blue_mask == 0xFF;
            for (int j = 0; j < y1 - y0; j++)
                for (int i = 0; i < x1 - x0; i++) {
                    unsigned long p;
                    if (fast) p = ((uint32_t *)(img->data + (size_t)j * img->bytes_per_line))[i];
                    else {
                        unsigned long raw = XGetPixel(img, i, j);
                        p = ((raw & img->red_mask) * 255 / (img->red_mask ? img->red_mask : 1)) << 16 |
                            ((raw & img->green_mask) * 255 / (img->green_mask ? img->green_mask : 1)) << 8 |
                            ((raw & img->blue_mask) * 255 / (img->blue_mask ? img->blue_mask : 1));
                    }
                    px[(size_t)(y0 - y + j) * w + (x0 - x + i)] = 0xFF000000 | (uint32_t)(p & 0xFFFFFF);
                }
            XDestroyImage(img);
        }
    }
    ft_unlock();
    return px;
}

static void write_bitmap(void *bmp, int x, int y, int w, int h, const uint32_t *px)
{
    int bw, bh;
    if (!bmp_size(bmp, &bw, &bh)) return;
    int x0 = x < 0 ? 0 : x, y0 = y < 0 ? 0 : y, x1 = x + w > bw ? bw : x + w, y1 = y + h > bh ? bh : y + h;
    if (x1 <= x0 || y1 <= y0) return;
    GpRect r = { x0, y0, x1 - x0, y1 - y0 };
    GpBitmapData bd;
    if (gp.Lock(bmp, &r, ImageLockModeWrite, PixelFormat32bppARGB, &bd) != 0) return;
    for (int j = 0; j < r.Height; j++)
        memcpy((char *)bd.Scan0 + (size_t)j * bd.Stride, &px[(size_t)(y0 - y + j) * w + (x0 - x)], (size_t)r.Width * 4);
    gp.Unlock(bmp, &bd);
}

static void write_window(gdiobj *dc, int x, int y, int w, int h, const uint32_t *px)
{
    Display *d = ft_lock();
    if (!d) return;
    Window target = dc->win ? (dc->whole ? ft_frame(dc->win) : dc->win) : ft_root();
    Visual *vis = DefaultVisual(d, DefaultScreen(d));
    char *data = malloc((size_t)w * h * 4);
    memcpy(data, px, (size_t)w * h * 4);
    XImage *img = XCreateImage(d, vis, DefaultDepth(d, DefaultScreen(d)), ZPixmap, 0, data, w, h, 32, w * 4);
    if (img) {
        GC gc = XCreateGC(d, target, 0, NULL);
        XPutImage(d, target, gc, img, 0, 0, x, y, w, h);
        XFreeGC(d, gc);
        XDestroyImage(img);
    } else
        free(data);
    ft_unlock();
}

static void write_dc(gdiobj *dc, int x, int y, int w, int h, const uint32_t *px)
{
    if (dc->kind == K_MEMORY_DC) write_bitmap(dc->bitmap, x, y, w, h, px);
    else write_window(dc, x, y, w, h, px);
}

static COLORREF argb_to_colorref(uint32_t c) { return ((c & 0xFF) << 16) | (c & 0xFF00) | ((c >> 16) & 0xFF); }
static uint32_t colorref_to_argb(COLORREF c) { return 0xFF000000 | ((c & 0xFF) << 16) | (c & 0xFF00) | ((c >> 16) & 0xFF); }

/* ---- device contexts ----------------------------------------------------------------------------- */

static HANDLE window_dc(HWND hwnd, int whole)
{
    Window w = hwnd ? ft_xw(hwnd) : 0;
    if (w) {
        if (!ft_lock()) { ft_set_error(ERROR_INVALID_WINDOW_HANDLE); return 0; }
        int ok = ft_valid(w);
        if (ok && w == ft_root()) w = 0;
        ft_unlock();
        if (!ok) { ft_set_error(ERROR_INVALID_WINDOW_HANDLE); return 0; }
    }
    HANDLE h = new_obj(K_WINDOW_DC);
    if (h) { obj(h)->win = w; obj(h)->whole = whole; }
    return h;
}

API HANDLE GetDC(HWND hwnd) { return window_dc(hwnd, 0); }

API int ReleaseDC(HWND hwnd, HANDLE hdc)
{
    (void)hwnd;
    gdiobj *dc = obj(hdc);
    if (!dc || dc->kind != K_WINDOW_DC) return 0;
    dc->kind = K_FREE;
    return 1;
}

API HANDLE CreateDCA(const char *driver, const char *device, const char *output, const void *init)
{
    (void)driver; (void)device; (void)output; (void)init;
    return window_dc(0, 0);
}

API HANDLE CreateDCW(const WCHAR *driver, const WCHAR *device, const WCHAR *output, const void *init)
{
    (void)driver; (void)device; (void)output; (void)init;
    return window_dc(0, 0);
}

API HANDLE CreateCompatibleDC(HANDLE hdc)
{
    if (hdc && !obj(hdc)) { ft_set_error(ERROR_INVALID_HANDLE); return 0; }
    return new_obj(K_MEMORY_DC);
}

API BOOL DeleteDC(HANDLE hdc)
{
    gdiobj *dc = obj(hdc);
    if (!dc || (dc->kind != K_MEMORY_DC && dc->kind != K_WINDOW_DC)) return FALSE;
    dc->kind = K_FREE;
    return TRUE;
}

static int bitmap_selected(void *bmp)
{
    for (int i = 0; i < GDI_MAX; i++)
        if (g_obj[i].kind == K_MEMORY_DC && g_obj[i].bitmap == bmp) return 1;
    return 0;
}

API HANDLE SelectObject(HANDLE hdc, HANDLE h)
{
    gdiobj *dc = obj(hdc), *o = obj(h);
    if (!dc || (dc->kind != K_MEMORY_DC && dc->kind != K_WINDOW_DC)) { ft_set_error(ERROR_INVALID_HANDLE); return 0; }
    if (o && o->kind == K_BRUSH) { HANDLE old = dc->brush; dc->brush = h; return old ? old : h; }
    if (o && o->kind == K_PEN) { HANDLE old = dc->pen; dc->pen = h; return old ? old : h; }
    if (o && (o->kind == K_REGION || o->kind == K_FONT)) return h;
    if (dc->kind != K_MEMORY_DC) { ft_set_error(ERROR_INVALID_PARAMETER); return 0; }
    void *bmp = NULL;
    if (!(o && o->kind == K_STOCK_BITMAP)) {
        bmp = as_bitmap(h);
        int bw, bh;
        if (!bmp || !bmp_size(bmp, &bw, &bh)) { ft_set_error(ERROR_INVALID_HANDLE); return 0; }
    }
    HANDLE old = dc->bitmap ? (HANDLE)dc->bitmap : stock_bitmap();
    dc->bitmap = bmp;
    return old;
}

API BOOL DeleteObject(HANDLE h)
{
    gdiobj *o = obj(h);
    if (o) {
        if (o->stock) return TRUE;
        if (o->kind == K_MEMORY_DC || o->kind == K_WINDOW_DC) return FALSE;
        o->kind = K_FREE;
        return TRUE;
    }
    void *bmp = as_bitmap(h);
    if (!bmp || bitmap_selected(bmp) || !gp_load()) return FALSE;
    return gp.Dispose(bmp) == 0;
}

API HANDLE CreateSolidBrush(COLORREF c)
{
    HANDLE h = new_obj(K_BRUSH);
    if (h) obj(h)->color = c & 0xFFFFFF;
    return h;
}

DWORD GetSysColor(int idx);

API HANDLE GetSysColorBrush(int idx)
{
    static HANDLE brushes[31];
    if (idx < 0 || idx >= 31) return 0;
    if (!brushes[idx]) {
        HANDLE h = CreateSolidBrush(GetSysColor(idx));
        obj(h)->stock = 1;
        brushes[idx] = h;
    }
    return brushes[idx];
}

/* ---- pixels and outlines ----------------------------------------------------------------------- */

#define CLR_INVALID 0xFFFFFFFFu

API COLORREF GetPixel(HANDLE hdc, int x, int y)
{
    gdiobj *dc = obj(hdc);
    if (!dc) return CLR_INVALID;
    if (dc->kind == K_MEMORY_DC) {
        int bw, bh;
        UINT argb;
        if (!dc->bitmap || !bmp_size(dc->bitmap, &bw, &bh) || x < 0 || y < 0 || x >= bw || y >= bh) return CLR_INVALID;
        if (gp.GetPixel(dc->bitmap, x, y, &argb) != 0) return CLR_INVALID;
        return argb_to_colorref(argb);
    }
    if (dc->kind != K_WINDOW_DC) return CLR_INVALID;
    int ox, oy;
    dc_origin(dc, &ox, &oy);
    if (ox + x < 0 || oy + y < 0 || ox + x >= ft_screen_w() || oy + y >= ft_screen_h()) return CLR_INVALID;
    uint32_t *px = capture_screen(ox + x, oy + y, 1, 1);
    COLORREF c = argb_to_colorref(px[0]);
    free(px);
    return c;
}

API COLORREF SetPixel(HANDLE hdc, int x, int y, COLORREF c)
{
    gdiobj *dc = obj(hdc);
    if (!dc) return CLR_INVALID;
    uint32_t argb = colorref_to_argb(c);
    if (dc->kind == K_MEMORY_DC) {
        int bw, bh;
        if (!dc->bitmap || !bmp_size(dc->bitmap, &bw, &bh) || x < 0 || y < 0 || x >= bw || y >= bh) return CLR_INVALID;
        gp.SetPixel(dc->bitmap, x, y, argb);
    } else
        write_dc(dc, x, y, 1, 1, &argb);
    return c & 0xFFFFFF;
}

static void fill(gdiobj *dc, int x, int y, int w, int h, COLORREF c)
{
    if (w <= 0 || h <= 0) return;
    uint32_t *px = malloc((size_t)w * h * 4), argb = colorref_to_argb(c);
    for (int i = 0; i < w * h; i++) px[i] = argb;
    write_dc(dc, x, y, w, h, px);
    free(px);
}

API int FrameRect(HANDLE hdc, const RECT *r, HANDLE brush)
{
    gdiobj *dc = obj(hdc), *b = obj(brush);
    if (!dc || !r || !b) return 0;
    fill(dc, r->left, r->top, r->right - r->left, 1, b->color);
    fill(dc, r->left, r->bottom - 1, r->right - r->left, 1, b->color);
    fill(dc, r->left, r->top, 1, r->bottom - r->top, b->color);
    fill(dc, r->right - 1, r->top, 1, r->bottom - r->top, b->color);
    return 1;
}

API BOOL Rectangle(HANDLE hdc, int l, int t, int r, int b)
{
    gdiobj *dc = obj(hdc);
    if (!dc) return FALSE;
    gdiobj *br = obj(dc->brush), *pen = obj(dc->pen);
    COLORREF fillc = br ? br->color : 0xFFFFFF, penc = pen ? pen->color : 0;
    fill(dc, l, t, r - l, b - t, fillc);
    RECT rc = { l, t, r, b };
    HANDLE tmp = CreateSolidBrush(penc);
    FrameRect(hdc, &rc, tmp);
    DeleteObject(tmp);
    return TRUE;
}

/* ---- information ------------------------------------------------------------------------------- */

typedef struct { LONG bmType, bmWidth, bmHeight, bmWidthBytes; WORD bmPlanes, bmBitsPixel; void *bmBits; } BITMAP;

API int GetObjectA(HANDLE h, int cb, void *out)
{
    gdiobj *o = obj(h);
    BITMAP bm = { 0, 1, 1, 2, 1, 1, NULL };
    if (o && o->kind != K_STOCK_BITMAP) {
        if (o->kind == K_BRUSH && out && cb >= 12) { UINT lb[3] = { 0, o->color, 0 }; memcpy(out, lb, 12); return 12; }
        return 0;
    }
    if (!o) {
        int w, hh;
        if (!bmp_size(as_bitmap(h), &w, &hh)) return 0;
        bm.bmWidth = w;
        bm.bmHeight = hh;
        bm.bmWidthBytes = w * 4;
        bm.bmBitsPixel = 32;
    }
    if (!out) return (int)sizeof bm;
    int n = cb < (int)sizeof bm ? cb : (int)sizeof bm;
    memcpy(out, &bm, n);
    return n;
}

API int GetObjectW(HANDLE h, int cb, void *out) { return GetObjectA(h, cb, out); }

typedef struct {
    DWORD biSize; LONG biWidth, biHeight; WORD biPlanes, biBitCount; DWORD biCompression, biSizeImage;
    LONG biXPelsPerMeter, biYPelsPerMeter; DWORD biClrUsed, biClrImportant;
} BITMAPINFOHEADER;

/* 24- and 32-bit BI_RGB rows (bottom-up for a positive height, as on Windows). */
