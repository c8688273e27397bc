/*
 * Stand-in for the Windows API DLLs (see ftwin32.h): the X display, the window model shared by
 * the user32 and gdi32 parts, the last-error value and string conversions.
 */
#include "ftwin32.h"
#include <errno.h>
#include <pthread.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

/* ---- last error ---------------------------------------------------------------------------- */

static __thread DWORD t_last_error;

/* Mono's Marshal.GetLastWin32Error reads errno after a SetLastError=true call on Unix. */
void ft_set_error(DWORD code) { t_last_error = code; errno = (int)code; }
DWORD ft_get_error(void) { return t_last_error; }

API DWORD GetLastError(void) { return t_last_error; }
API void SetLastError(DWORD code) { ft_set_error(code); }

/* ---- display ------------------------------------------------------------------------------- */

static Display *g_dpy;
static pthread_mutex_t g_lock = PTHREAD_RECURSIVE_MUTEX_INITIALIZER_NP;
static int g_depth;
static int g_xerr;
static XErrorHandler g_prev;

static int ft_error_handler(Display *d, XErrorEvent *e)
{
    if (d == g_dpy) {
        g_xerr = e->error_code;
        return 0;
    }
    /* another connection of the process (Mono's): its own handler decides */
    return g_prev ? g_prev(d, e) : 0;
}

Display *ft_lock(void)
{
    pthread_mutex_lock(&g_lock);
    if (!g_dpy) {
        g_dpy = XOpenDisplay(NULL);
        if (!g_dpy) {
            pthread_mutex_unlock(&g_lock);
            return NULL;
        }
    }
    if (g_depth++ == 0) {
        g_xerr = 0;
        /* Another thread that saved and restored the handler while ours was set (a library of
           Mono's) may have left ours in place: the one before it stays the one to hand on to,
           else an error of Mono's connection would be handed to this handler itself, forever. */
        XErrorHandler prev = XSetErrorHandler(ft_error_handler);
        if (prev != ft_error_handler) g_prev = prev;
    }
    return g_dpy;
}

void ft_unlock(void)
{
    if (--g_depth == 0) {
        XSync(g_dpy, False);
        XSetErrorHandler(g_prev);
    }
    pthread_mutex_unlock(&g_lock);
}

int ft_xerror(void) { return g_xerr; }
Window ft_root(void) { return DefaultRootWindow(g_dpy); }

Atom ft_atom(const char *name)
{
    static struct { const char *name; Atom atom; } cache[64];
    static int n;
    for (int i = 0; i < n; i++)
        if (strcmp(cache[i].name, name) == 0) return cache[i].atom;
    Atom a = XInternAtom(g_dpy, name, False);
    if (n < 64) { cache[n].name = name; cache[n].atom = a; n++; }
    return a;
}

/* ---- window model -------------------------------------------------------------------------- */

Window ft_xw(HWND h) { return (Window)(uint32_t)h; }

int ft_valid(Window w)
{
    XWindowAttributes a;
    if (w == 0) return 0;
    int before = g_xerr;
    g_xerr = 0;
    Status s = XGetWindowAttributes(g_dpy, w, &a);
    int ok = s && !g_xerr;
    g_xerr = before;
    return ok;
}

int ft_has_prop(Window w, Atom a)
{
    Atom type = None;
    int format;
    unsigned long n, after;
    unsigned char *data = NULL;
    if (XGetWindowProperty(g_dpy, w, a, 0, 0, False, AnyPropertyType, &type, &format, &n, &after, &data) != Success)
        return 0;
    if (data) XFree(data);
    return type != None;
}

static int query_tree(Window w, Window *parent, Window **kids, unsigned *n)
{
    Window root;
    *kids = NULL;
    *n = 0;
    *parent = 0;
    if (!XQueryTree(g_dpy, w, &root, parent, kids, n)) return 0;
    return 1;
}

/* The Mono "whole" window of client window c, or 0 when c is not a Mono client window: the
   parent carries Mono's window-manager hints, c is its only child, and c carries no property
   besides WM_CLASS (which the IE stand-in sets). */
static Window mono_whole_of(Window c)
{
    Window parent, *kids;
    unsigned n;
    if (!query_tree(c, &parent, &kids, &n)) return 0;
    if (kids) XFree(kids);
    if (parent == 0 || parent == ft_root()) return 0;
    if (!ft_has_prop(parent, ft_atom("_MOTIF_WM_HINTS")) || !ft_has_prop(parent, ft_atom("XdndAware"))) return 0;
    Window pp, *pk;
    unsigned pn;
    if (!query_tree(parent, &pp, &pk, &pn)) return 0;
    int only = (pn == 1 && pk[0] == c);
    if (pk) XFree(pk);
    if (!only) return 0;
    int np = 0;
    Atom *props = XListProperties(g_dpy, c, &np);
    int others = 0;
    for (int i = 0; i < np; i++)
        if (props[i] != XA_WM_CLASS) others++;
    if (props) XFree(props);
    return others ? 0 : parent;
}

Window ft_frame(Window h)
{
    Window w = mono_whole_of(h);
    return w ? w : h;
}

Window ft_canon(Window w)
{
    Window parent, *kids;
    unsigned n;
    if (!query_tree(w, &parent, &kids, &n)) return w;
    Window c = (n == 1) ? kids[0] : 0;
    if (kids) XFree(kids);
    if (c && mono_whole_of(c) == w) return c;
    return w;
}

Window ft_toplevel_of(Window h)
{
    Window w = ft_frame(h), root = ft_root();
    for (;;) {
        Window parent, *kids;
        unsigned n;
        if (!query_tree(w, &parent, &kids, &n)) return 0;
        if (kids) XFree(kids);
        if (parent == root || parent == 0) break;
        if (ft_has_prop(w, ft_atom("WM_STATE"))) break;   /* managed top-level inside a WM frame */
        w = parent;
    }
    return ft_canon(w);
}

int ft_root_rect(Window w, RECT *r)
{
    XWindowAttributes a;
    int x, y;
    Window child;
    if (!ft_valid(w) || !XGetWindowAttributes(g_dpy, w, &a)) return 0;
    XTranslateCoordinates(g_dpy, w, ft_root(), 0, 0, &x, &y, &child);
    r->left = x;
    r->top = y;
    r->right = x + a.width;
    r->bottom = y + a.height;
    return 1;
}

char *ft_get_name(Window h)
{
    Window f = ft_frame(h);
    Atom type;
    int format;
    unsigned long n, after;
    unsigned char *data = NULL;
    if (XGetWindowProperty(g_dpy, f, ft_atom("_NET_WM_NAME"), 0, 65536, False, ft_atom("UTF8_STRING"),
                           &type, &format, &n, &after, &data) == Success && data && type != None) {
        char *s = strndup((char *)data, n);
        XFree(data);
        return s;
    }
    if (data) XFree(data);
    XTextProperty tp;
    if (XGetWMName(g_dpy, f, &tp) && tp.value) {
        char **list = NULL;
        int count = 0;
        char *s = NULL;
        if (Xutf8TextPropertyToTextList(g_dpy, &tp, &list, &count) >= Success && count > 0 && list)
            s = strdup(list[0]);
        else
            s = strndup((char *)tp.value, tp.nitems);
        if (list) XFreeStringList(list);
        XFree(tp.value);
        return s;
    }
    return strdup("");
}

/* ---- strings ------------------------------------------------------------------------------- */

char *ft_w2u(const WCHAR *w)
{
    if (!w) return NULL;
    size_t n = 0;
    while (w[n]) n++;
    char *out = malloc(n * 3 + 1), *p = out;
    for (size_t i = 0; i < n; i++) {
        uint32_t c = w[i];
        if (c >= 0xD800 && c < 0xDC00 && i + 1 < n && w[i + 1] >= 0xDC00 && w[i + 1] < 0xE000) {
            c = 0x10000 + ((c - 0xD800) << 10) + (w[i + 1] - 0xDC00);
            i++;
        }
        if (c < 0x80) *p++ = (char)c;
        else if (c < 0x800) { *p++ = 0xC0 | (c >> 6); *p++ = 0x80 | (c & 0x3F); }
        else if (c < 0x10000) { *p++ = 0xE0 | (c >> 12); *p++ = 0x80 | ((c >> 6) & 0x3F); *p++ = 0x80 | (c & 0x3F); }
        else { *p++ = 0xF0 | (c >> 18); *p++ = 0x80 | ((c >> 12) & 0x3F); *p++ = 0x80 | ((c >> 6) & 0x3F); *p++ = 0x80 | (c & 0x3F); }
    }
    *p = 0;
    return out;
}

static uint32_t next_cp(const unsigned char **ps)
{
    const unsigned char *s = *ps;
    uint32_t c = *s++;
    int extra = 0;
    if (c >= 0xF0) { c &= 0x07; extra = 3; }
    else if (c >= 0xE0) { c &= 0x0F; extra = 2; }
    else if (c >= 0xC0) { c &= 0x1F; extra = 1; }
    while (extra-- > 0 && (*s & 0xC0) == 0x80) c = (c << 6) | (*s++ & 0x3F);
    *ps = s;
    return c;
}

int ft_u2w(const char *s, WCHAR *out, int cap)
{
    const unsigned char *p = (const unsigned char *)s;
    int n = 0;
    if (cap <= 0) return 0;
    while (*p) {
        uint32_t c = next_cp(&p);
        if (c >= 0x10000) {
            if (n + 2 > cap - 1) break;
            c -= 0x10000;
            out[n++] = 0xD800 + (c >> 10);
            out[n++] = 0xDC00 + (c & 0x3FF);
        } else {
            if (n + 1 > cap - 1) break;
            out[n++] = (WCHAR)c;
        }
    }
    out[n] = 0;
    return n;
}

int ft_wlen_of_utf8(const char *s)
{
    const unsigned char *p = (const unsigned char *)s;
    int n = 0;
    while (*p) n += next_cp(&p) >= 0x10000 ? 2 : 1;
    return n;
}

int ft_copy_a(const char *s, char *buf, int cap)
{
    if (!buf || cap <= 0) return 0;
    int n = (int)strlen(s);
    if (n > cap - 1) {
        n = cap - 1;
        while (n > 0 && ((unsigned char)s[n] & 0xC0) == 0x80) n--;   /* no half characters */
    }
    memcpy(buf, s, n);
    buf[n] = 0;
    return n;
}

char *ft_local_path(const char *p)
{
    if (!p) return NULL;
    if (((p[0] >= 'A' && p[0] <= 'Z') || (p[0] >= 'a' && p[0] <= 'z')) && p[1] == ':') p += 2;
    char *s = strdup(p);
    for (char *q = s; *q; q++)
        if (*q == '\\') *q = '/';
    return s;
}
