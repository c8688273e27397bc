/*
 * Stand-in for the Windows API DLLs (see ftwin32.h): user32 — windows (find, enumerate,
 * parent/child, text, class, geometry, show, move, focus), messages, the system menu, cursor,
 * screen metrics and synthetic input, over the X11 display's windows.
 *
 * Entry points taking strings come as ...A (UTF-8, what Mono passes for Ansi/Auto on Unix) and
 * ...W (UTF-16); Mono looks up "Name", then "NameA"/"NameW".
 */
#include "ftwin32.h"
#include <X11/keysym.h>
#include <X11/XKBlib.h>
#include <ctype.h>
#include <pthread.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>
#include <unistd.h>
#include <sys/syscall.h>

/* Class reported for a Mono WinForms window, which carries no WM_CLASS (what Windows reports for
   a Windows Forms window, up to the per-process suffix). */
#define MONO_FORMS_CLASS "WindowsForms10.Window.8.app.0"
#define DESKTOP_CLASS "#32769"

typedef BOOL (*WNDENUMPROC)(HWND, LPARAM);

HWND GetForegroundWindow(void);

/* ---- window lists ---------------------------------------------------------------------------- */

typedef struct { Window *w; int n, cap; } wlist;

static void wl_add(wlist *l, Window w)
{
    if (l->n == l->cap) {
        l->cap = l->cap ? l->cap * 2 : 32;
        l->w = realloc(l->w, l->cap * sizeof(Window));
    }
    l->w[l->n++] = w;
}

static int x_children(Window w, Window **kids, unsigned *n, Window *parent)
{
    Window root, par;
    *kids = NULL;
    *n = 0;
    if (!XQueryTree(ft_lock(), w, &root, &par, kids, n)) { ft_unlock(); return 0; }
    if (parent) *parent = par;
    ft_unlock();
    return 1;
}

/* Below a window manager's frame, the application window is the descendant with WM_STATE. */
static Window toplevel_client(Window f, int depth)
{
    if (ft_has_prop(f, ft_atom("WM_STATE")) || depth > 2) return f;
    Window *kids;
    unsigned n;
    Window found = 0;
    if (x_children(f, &kids, &n, NULL)) {
        for (int i = (int)n - 1; i >= 0 && !found; i--) {
            Window c = toplevel_client(kids[i], depth + 1);
            if (ft_has_prop(c, ft_atom("WM_STATE"))) found = c;
        }
        if (kids) XFree(kids);
    }
    return found ? found : f;
}

static int wm_running(void)
{
    return ft_has_prop(ft_root(), ft_atom("_NET_SUPPORTING_WM_CHECK"));
}

/* Top-level windows, topmost first (Windows' Z order). */
static void list_toplevels(wlist *l)
{
    Window *kids;
    unsigned n;
    if (!x_children(ft_root(), &kids, &n, NULL)) return;
    int wm = wm_running();
    for (int i = (int)n - 1; i >= 0; i--)
        wl_add(l, ft_canon(wm ? toplevel_client(kids[i], 0) : kids[i]));
    if (kids) XFree(kids);
}

/* The children of handle parent (0 or the root: the top-level windows), topmost first. */
static void list_children(Window parent, wlist *l)
{
    if (parent == 0 || parent == ft_root()) { list_toplevels(l); return; }
    Window *kids;
    unsigned n;
    if (!x_children(parent, &kids, &n, NULL)) return;
    for (int i = (int)n - 1; i >= 0; i--) wl_add(l, ft_canon(kids[i]));
    if (kids) XFree(kids);
}

/* Windows' parent of handle h: 0 for a top-level window. */
static Window logical_parent(Window h)
{
    Window f = ft_frame(h), parent, *kids;
    unsigned n;
    if (!x_children(f, &kids, &n, &parent)) return 0;
    if (kids) XFree(kids);
    if (parent == 0 || parent == ft_root()) return 0;
    if (ft_has_prop(f, ft_atom("WM_STATE"))) return 0;
    return parent;
}

static Window owner_of(Window h)
{
    Window owner = 0;
    if (XGetTransientForHint(ft_lock(), ft_frame(h), &owner) && owner && owner != ft_root())
        owner = ft_canon(owner);
    else
        owner = 0;
    ft_unlock();
    return owner;
}

static char *get_class(Window h)
{
    Display *d = ft_lock();
    XClassHint ch;
    char *s = NULL;
    if (h == ft_root()) s = strdup(DESKTOP_CLASS);
    else {
        Window f = ft_frame(h);
        if (XGetClassHint(d, h, &ch) || (f != h && XGetClassHint(d, f, &ch))) {
            s = strdup(ch.res_class ? ch.res_class : "");
            if (ch.res_name) XFree(ch.res_name);
            if (ch.res_class) XFree(ch.res_class);
        } else
            s = strdup(f != h ? MONO_FORMS_CLASS : "");
    }
    ft_unlock();
    return s;
}

static int matches(Window h, const char *cls, const char *title)
{
    if (cls) {
        char *c = get_class(h);
        int ok = strcasecmp(c, cls) == 0;
        free(c);
        if (!ok) return 0;
    }
    if (title) {
        Display *d = ft_lock();
        (void)d;
        char *t = ft_get_name(h);
        ft_unlock();
        int ok = strcasecmp(t, title) == 0;
        free(t);
        if (!ok) return 0;
    }
    return 1;
}

/* ---- validity helpers ------------------------------------------------------------------------ */

static Window valid_handle(HWND hwnd)
{
    Window w = ft_xw(hwnd);
    if (!ft_lock()) { ft_set_error(ERROR_INVALID_WINDOW_HANDLE); return 0; }
    int ok = ft_valid(w);
    ft_unlock();
    if (!ok) { ft_set_error(ERROR_INVALID_WINDOW_HANDLE); return 0; }
    return w;
}

static int map_state(Window w)
{
    XWindowAttributes a;
    Display *d = ft_lock();
    int st = XGetWindowAttributes(d, w, &a) ? a.map_state : IsUnmapped;
    ft_unlock();
    return st;
}

static int net_state_has(Window f, const char *state)
{
    Display *d = ft_lock();
    Atom type, want = ft_atom(state);
    int format, found = 0;
    unsigned long n, after;
    unsigned char *data = NULL;
    if (XGetWindowProperty(d, f, ft_atom("_NET_WM_STATE"), 0, 64, False, XA_ATOM, &type, &format, &n, &after, &data) == Success && data) {
        for (unsigned long i = 0; i < n; i++)
            if (((Atom *)data)[i] == want) found = 1;
        XFree(data);
    }
    ft_unlock();
    return found;
}

static long wm_state(Window f)
{
    Display *d = ft_lock();
    Atom type;
    int format;
    unsigned long n, after;
    unsigned char *data = NULL;
    long st = -1;
    Atom a = ft_atom("WM_STATE");
    if (XGetWindowProperty(d, f, a, 0, 2, False, a, &type, &format, &n, &after, &data) == Success && data && n > 0)
        st = ((long *)data)[0];
    if (data) XFree(data);
    ft_unlock();
    return st;
}

/* Adds or removes _NET_WM_STATE atoms: through the window manager when one runs, else on the
   property itself (this library then plays the window manager's part). */
static void set_net_state(Window f, int add, const char *s1, const char *s2)
{
    Display *d = ft_lock();
    Atom a1 = ft_atom(s1), a2 = s2 ? ft_atom(s2) : 0, prop = ft_atom("_NET_WM_STATE");
    if (wm_running()) {
        XEvent e;
        memset(&e, 0, sizeof e);
        e.xclient.type = ClientMessage;
        e.xclient.window = f;
        e.xclient.message_type = prop;
        e.xclient.format = 32;
        e.xclient.data.l[0] = add ? 1 : 0;
        e.xclient.data.l[1] = a1;
        e.xclient.data.l[2] = a2;
        e.xclient.data.l[3] = 1;
        XSendEvent(d, ft_root(), False, SubstructureRedirectMask | SubstructureNotifyMask, &e);
    } else {
        Atom type, out[64];
        int format, m = 0;
        unsigned long n = 0, after;
        unsigned char *data = NULL;
        if (XGetWindowProperty(d, f, prop, 0, 60, False, XA_ATOM, &type, &format, &n, &after, &data) == Success && data) {
            for (unsigned long i = 0; i < n; i++) {
                Atom x = ((Atom *)data)[i];
                if (x != a1 && x != a2) out[m++] = x;
            }
            XFree(data);
        }
        if (add) { out[m++] = a1; if (a2) out[m++] = a2; }
        XChangeProperty(d, f, prop, XA_ATOM, 32, PropModeReplace, (unsigned char *)out, m);
    }
    ft_unlock();
}

/* ---- screen ---------------------------------------------------------------------------------- */

int ft_screen_w(void)
{
    Display *d = ft_lock();
    int w = d ? DisplayWidth(d, DefaultScreen(d)) : 0;
    if (d) ft_unlock();
    return w;
}

int ft_screen_h(void)
{
    Display *d = ft_lock();
    int h = d ? DisplayHeight(d, DefaultScreen(d)) : 0;
    if (d) ft_unlock();
    return h;
}

static void work_area(RECT *r)
{
    Display *d = ft_lock();
    Atom type;
    int format;
    unsigned long n, after;
    unsigned char *data = NULL;
    r->left = r->top = 0;
    r->right = DisplayWidth(d, DefaultScreen(d));
    r->bottom = DisplayHeight(d, DefaultScreen(d));
    if (XGetWindowProperty(d, ft_root(), ft_atom("_NET_WORKAREA"), 0, 4, False, XA_CARDINAL, &type, &format, &n, &after, &data) == Success && data && n >= 4) {
        long *v = (long *)data;
        r->left = v[0]; r->top = v[1]; r->right = v[0] + v[2]; r->bottom = v[1] + v[3];
    }
    if (data) XFree(data);
    ft_unlock();
}

/* ---- find / enumerate / relations -------------------------------------------------------------- */

static const char *str_arg(const char *s) { return ((uintptr_t)s < 0x10000) ? NULL : s; }   /* atoms count as "any" */

static HWND find_window(Window parent, Window after, const char *cls, const char *title)
{
    if (!ft_lock()) return 0;
    wlist l = {0};
    list_children(parent, &l);
    int start = 0;
    if (after) {
        start = l.n;
        for (int i = 0; i < l.n; i++) if (l.w[i] == after) { start = i + 1; break; }
    }
    HWND found = 0;
    for (int i = start; i < l.n && !found; i++)
        if (matches(l.w[i], cls, title)) found = l.w[i];
    free(l.w);
    ft_unlock();
    return found;
}

API HWND FindWindowA(const char *cls, const char *title)
{
    return find_window(0, 0, str_arg(cls), str_arg(title));
}

API HWND FindWindowW(const WCHAR *cls, const WCHAR *title)
{
    char *c = ((uintptr_t)cls < 0x10000) ? NULL : ft_w2u(cls), *t = ((uintptr_t)title < 0x10000) ? NULL : ft_w2u(title);
    HWND h = find_window(0, 0, c, t);
    free(c);
    free(t);
    return h;
}

API HWND FindWindowExA(HWND parent, HWND after, const char *cls, const char *title)
{
    return find_window(ft_xw(parent), ft_xw(after), str_arg(cls), str_arg(title));
}

API HWND FindWindowExW(HWND parent, HWND after, const WCHAR *cls, const WCHAR *title)
{
    char *c = ((uintptr_t)cls < 0x10000) ? NULL : ft_w2u(cls), *t = ((uintptr_t)title < 0x10000) ? NULL : ft_w2u(title);
    HWND h = find_window(ft_xw(parent), ft_xw(after), c, t);
    free(c);
    free(t);
    return h;
}

static void list_descendants(Window parent, wlist *out)
{
    wlist l = {0};
    list_children(parent, &l);
    for (int i = 0; i < l.n; i++) {
        wl_add(out, l.w[i]);
        list_descendants(l.w[i], out);
    }
    free(l.w);
}

API BOOL EnumChildWindows(HWND parent, WNDENUMPROC proc, LPARAM lp)
{
    if (!proc || !ft_lock()) return FALSE;
    wlist l = {0};
    if (parent == 0) list_toplevels(&l);
    else list_descendants(ft_xw(parent), &l);
    ft_unlock();
    for (int i = 0; i < l.n; i++)
        if (!proc(l.w[i], lp)) break;
    free(l.w);
    return TRUE;
}

API HWND GetDesktopWindow(void)
{
    Display *d = ft_lock();
    if (!d) return 0;
    HWND r = ft_root();
    ft_unlock();
    return r;
}

enum { GW_HWNDFIRST = 0, GW_HWNDLAST = 1, GW_HWNDNEXT = 2, GW_HWNDPREV = 3, GW_OWNER = 4, GW_CHILD = 5 };

API HWND GetWindow(HWND hwnd, UINT cmd)
{
    if (!ft_lock()) return 0;
    Window w = valid_handle(hwnd), result = 0;
    if (w) {
        wlist l = {0};
        if (cmd == GW_CHILD) {
            list_children(w == ft_root() ? 0 : w, &l);
            if (l.n) result = l.w[0];
        } else if (cmd == GW_OWNER) {
            result = owner_of(w);
        } else if (cmd <= GW_HWNDPREV && w != ft_root()) {
            Window me = ft_canon(w);
            list_children(logical_parent(me), &l);
            int idx = -1;
            for (int i = 0; i < l.n; i++) if (l.w[i] == me) { idx = i; break; }
            if (cmd == GW_HWNDFIRST && l.n) result = l.w[0];
            else if (cmd == GW_HWNDLAST && l.n) result = l.w[l.n - 1];
            else if (cmd == GW_HWNDNEXT && idx >= 0 && idx + 1 < l.n) result = l.w[idx + 1];
            else if (cmd == GW_HWNDPREV && idx > 0) result = l.w[idx - 1];
        }
        free(l.w);
    }
    ft_unlock();
    return result;
}

API HWND GetParent(HWND hwnd)
{
    if (!ft_lock()) return 0;
    Window w = valid_handle(hwnd), p = 0;
    if (w && w != ft_root()) {
        p = logical_parent(w);
        if (!p) p = owner_of(w);
    }
    ft_unlock();
    return p;
}

enum { GA_PARENT = 1, GA_ROOT = 2, GA_ROOTOWNER = 3 };

API HWND GetAncestor(HWND hwnd, UINT flags)
{
    if (!ft_lock()) return 0;
    Window w = valid_handle(hwnd), r = 0;
    if (w && w != ft_root()) {
        if (flags == GA_PARENT) {
            r = logical_parent(w);
            if (!r) r = ft_root();
        } else {
            r = w;
            for (Window p; (p = logical_parent(r)) != 0;) r = p;
            if (flags == GA_ROOTOWNER)
                for (Window o; (o = owner_of(r)) != 0 && o != r;) r = o;
        }
    }
    ft_unlock();
    return r;
}

API HWND SetParent(HWND child, HWND parent)
{
    if (!ft_lock()) return 0;
    Window w = valid_handle(child), old = 0;
    if (w) {
        Display *d = ft_lock();
        Window f = ft_frame(w), np = parent ? ft_xw(parent) : ft_root();
        XWindowAttributes a;
        old = logical_parent(w);
        if (ft_valid(np) && XGetWindowAttributes(d, f, &a)) XReparentWindow(d, f, np, a.x, a.y);
        ft_unlock();
        if (!old) old = ft_root();
    }
    ft_unlock();
    return old;
}

API BOOL IsWindow(HWND hwnd)
{
    if (!hwnd || !ft_lock()) return FALSE;
    BOOL r = ft_valid(ft_xw(hwnd));
    ft_unlock();
    return r;
}

API BOOL IsWindowVisible(HWND hwnd)
{
    if (!ft_lock()) return FALSE;
    Window w = valid_handle(hwnd);
    BOOL r = w && map_state(ft_frame(w)) == IsViewable;
    ft_unlock();
    return r;
}

static BOOL is_iconic(Window f)
{
    return wm_state(f) == IconicState || net_state_has(f, "_NET_WM_STATE_HIDDEN");
}

API BOOL IsIconic(HWND hwnd)
{
    if (!ft_lock()) return FALSE;
    Window w = valid_handle(hwnd);
    BOOL r = w && is_iconic(ft_frame(w));
    ft_unlock();
    return r;
}

API BOOL EnableWindow(HWND hwnd, BOOL enable) { (void)hwnd; (void)enable; return FALSE; }

/* ---- text and class ---------------------------------------------------------------------------- */

static char *text_of(HWND hwnd)
{
    if (!ft_lock()) return NULL;
    Window w = valid_handle(hwnd);
    char *s = w ? (w == ft_root() ? strdup("") : ft_get_name(w)) : NULL;
    ft_unlock();
    return s;
}

static void set_text(Window w, const char *s)
{
    Display *d = ft_lock();
    Window f = ft_frame(w);
    XChangeProperty(d, f, ft_atom("_NET_WM_NAME"), ft_atom("UTF8_STRING"), 8, PropModeReplace, (const unsigned char *)s, (int)strlen(s));
    XTextProperty tp;
    char *list[1] = { (char *)s };
    if (Xutf8TextListToTextProperty(d, list, 1, XStdICCTextStyle, &tp) >= Success) {
        XSetWMName(d, f, &tp);
        XFree(tp.value);
    }
    ft_unlock();
}

API int GetWindowTextW(HWND hwnd, WCHAR *buf, int max)
{
    char *s = text_of(hwnd);
    if (!s) { if (buf && max > 0) buf[0] = 0; return 0; }
    int n = buf ? ft_u2w(s, buf, max) : 0;
    free(s);
    return n;
}

API int InternalGetWindowText(HWND hwnd, WCHAR *buf, int max) { return GetWindowTextW(hwnd, buf, max); }

API int GetWindowTextLengthA(HWND hwnd)
{
    char *s = text_of(hwnd);
    int n = s ? (int)strlen(s) : 0;
    free(s);
    return n;
}

API int GetWindowTextLengthW(HWND hwnd)
{
    char *s = text_of(hwnd);
    int n = s ? ft_wlen_of_utf8(s) : 0;
    free(s);
    return n;
}

API BOOL SetWindowTextA(HWND hwnd, const char *text)
{
    Window w = valid_handle(hwnd);
    if (!w) return FALSE;
    set_text(w, text ? text : "");
    return TRUE;
}

API BOOL SetWindowTextW(HWND hwnd, const WCHAR *text)
{
    Window w = valid_handle(hwnd);
    if (!w) return FALSE;
    char *s = text ? ft_w2u(text) : strdup("");
    set_text(w, s);
    free(s);
    return TRUE;
}

API int GetClassNameA(HWND hwnd, char *buf, int max)
{
    if (!valid_handle(hwnd)) return 0;
    char *c = get_class(ft_xw(hwnd));
    int n = ft_copy_a(c, buf, max);
    free(c);
    return n;
}

API int GetClassNameW(HWND hwnd, WCHAR *buf, int max)
{
    if (!valid_handle(hwnd)) return 0;
    char *c = get_class(ft_xw(hwnd));
    int n = buf ? ft_u2w(c, buf, max) : 0;
    free(c);
    return n;
}

/* ---- geometry ------------------------------------------------------------------------------------ */

/* The outer rectangle: the window manager's frame included when there is one. */
static int window_rect(Window w, RECT *r)
{
    Display *d = ft_lock();
    int ok;
    if (w == ft_root()) {
        r->left = r->top = 0;
        r->right = DisplayWidth(d, DefaultScreen(d));
        r->bottom = DisplayHeight(d, DefaultScreen(d));
        ok = 1;
    } else {
        Window f = ft_frame(w), top = f;
        if (ft_has_prop(f, ft_atom("WM_STATE"))) {
            for (;;) {
                Window parent, *kids;
                unsigned n;
                if (!x_children(top, &kids, &n, &parent)) break;
                if (kids) XFree(kids);
                if (parent == ft_root() || parent == 0) break;
                top = parent;
            }
        }
        XWindowAttributes a;
        ok = ft_root_rect(top, r) && XGetWindowAttributes(d, top, &a);
        /* X places a window's border outside its origin; Windows' rectangle holds the border */
        if (ok) { r->left -= a.border_width; r->top -= a.border_width; r->right += a.border_width; r->bottom += a.border_width; }
    }
    ft_unlock();
    return ok;
}

API BOOL GetWindowRect(HWND hwnd, RECT *r)
{
    if (!r || !ft_lock()) return FALSE;
    Window w = valid_handle(hwnd);
    BOOL ok = w && window_rect(w, r);
    ft_unlock();
    return ok;
}

/* The client window's size; a Mono client window shows only as far as its whole window reaches. */
API BOOL GetClientRect(HWND hwnd, RECT *r)
{
    if (!r || !ft_lock()) return FALSE;
    Window w = valid_handle(hwnd);
    XWindowAttributes a, fa;
    BOOL ok = w && XGetWindowAttributes(ft_lock(), w, &a);
    if (w) ft_unlock();
    if (ok) {
        Window f = ft_frame(w);
        if (f != w && XGetWindowAttributes(ft_lock(), f, &fa)) {
            if (fa.width - a.x < a.width) a.width = fa.width - a.x;
            if (fa.height - a.y < a.height) a.height = fa.height - a.y;
        }
        if (f != w) ft_unlock();
        r->left = r->top = 0;
        r->right = a.width;
        r->bottom = a.height;
    }
    ft_unlock();
    return ok;
}

static void move_resize(Window w, int x, int y, int cx, int cy, int move, int size)
{
    Display *d = ft_lock();
    Window f = ft_frame(w);
    XWindowChanges c;
    XWindowAttributes a;
    unsigned mask = 0;
    int bw = XGetWindowAttributes(d, f, &a) ? 2 * a.border_width : 0;   /* cx, cy hold the border */
    if (move) { c.x = x; c.y = y; mask |= CWX | CWY; }
    if (size) { c.width = cx > bw ? cx - bw : 1; c.height = cy > bw ? cy - bw : 1; mask |= CWWidth | CWHeight; }
    if (mask) XConfigureWindow(d, f, mask, &c);
    ft_unlock();
}

API BOOL MoveWindow(HWND hwnd, int x, int y, int cx, int cy, BOOL repaint)
{
    (void)repaint;
    if (!ft_lock()) return FALSE;
    Window w = valid_handle(hwnd);
    if (w) move_resize(w, x, y, cx, cy, 1, 1);
    ft_unlock();
    return w != 0;
}

enum { SWP_NOSIZE = 0x1, SWP_NOMOVE = 0x2, SWP_NOZORDER = 0x4, SWP_NOACTIVATE = 0x10, SWP_SHOWWINDOW = 0x40, SWP_HIDEWINDOW = 0x80 };

API BOOL SetWindowPos(HWND hwnd, HWND after, int x, int y, int cx, int cy, UINT flags)
{
    if (!ft_lock()) return FALSE;
    Window w = valid_handle(hwnd);
    if (w) {
        Display *d = ft_lock();
        Window f = ft_frame(w);
        move_resize(w, x, y, cx, cy, !(flags & SWP_NOMOVE), !(flags & SWP_NOSIZE));
        if (!(flags & SWP_NOZORDER)) {
            uint32_t a = (uint32_t)after;
            if (a == 0xFFFFFFFFu) { set_net_state(f, 1, "_NET_WM_STATE_ABOVE", NULL); XRaiseWindow(d, f); }
            else if (a == 0xFFFFFFFEu) set_net_state(f, 0, "_NET_WM_STATE_ABOVE", NULL);
            else if (a == 0) XRaiseWindow(d, f);
            else if (a == 1) XLowerWindow(d, f);
            else {
                XWindowChanges c;
                c.sibling = ft_frame(ft_xw(after));
                c.stack_mode = Below;
                XConfigureWindow(d, f, CWSibling | CWStackMode, &c);
            }
        }
        if (flags & SWP_SHOWWINDOW) XMapWindow(d, f);
        if (flags & SWP_HIDEWINDOW) XUnmapWindow(d, f);
        ft_unlock();
    }
    ft_unlock();
    return w != 0;
}

enum { SW_HIDE = 0, SW_SHOWNORMAL = 1, SW_SHOWMINIMIZED = 2, SW_MAXIMIZE = 3, SW_SHOWNOACTIVATE = 4, SW_SHOW = 5,
       SW_MINIMIZE = 6, SW_SHOWMINNOACTIVE = 7, SW_SHOWNA = 8, SW_RESTORE = 9, SW_SHOWDEFAULT = 10, SW_FORCEMINIMIZE = 11 };

/* Back to the rectangle SW_MAXIMIZE kept (no window manager). */
static void restore_normal_rect(Window w, Window f)
{
    Display *d = ft_lock();
    Atom type;
    int format;
    unsigned long n, after;
    unsigned char *data = NULL;
    if (XGetWindowProperty(d, f, ft_atom("_FT_NORMAL_RECT"), 0, 4, True, XA_CARDINAL, &type, &format, &n, &after, &data) == Success && data && n == 4) {
        long *v = (long *)data;
        move_resize(w, (int)v[0], (int)v[1], (int)v[2], (int)v[3], 1, 1);
    }
    if (data) XFree(data);
    ft_unlock();
}

static BOOL show_window(HWND hwnd, int cmd)
{
    if (!ft_lock()) return FALSE;
    Window w = valid_handle(hwnd);
    BOOL was = FALSE;
    if (w) {
        Display *d = ft_lock();
        Window f = ft_frame(w);
        int top = logical_parent(w) == 0, wm = wm_running();
        was = map_state(f) != IsUnmapped;
        switch (cmd) {
        case SW_HIDE:
            if (top && wm) XWithdrawWindow(d, f, DefaultScreen(d));
            else XUnmapWindow(d, f);
            break;
        case SW_SHOWMINIMIZED: case SW_MINIMIZE: case SW_SHOWMINNOACTIVE: case SW_FORCEMINIMIZE:
            if (top && wm) XIconifyWindow(d, f, DefaultScreen(d));
            else {
                /* no window manager: the window leaves the screen and is marked iconic */
                long st[2] = { IconicState, None };
                XUnmapWindow(d, f);
                XChangeProperty(d, f, ft_atom("WM_STATE"), ft_atom("WM_STATE"), 32, PropModeReplace, (unsigned char *)st, 2);
                set_net_state(f, 1, "_NET_WM_STATE_HIDDEN", NULL);
            }
            break;
        case SW_MAXIMIZE:
            if (!wm && top) {
                RECT wa, r;
                /* no window manager: this library keeps the normal rectangle for the restore */
                if (!net_state_has(f, "_NET_WM_STATE_MAXIMIZED_VERT") && window_rect(w, &r)) {
                    long v[4] = { r.left, r.top, r.right - r.left, r.bottom - r.top };
                    XChangeProperty(d, f, ft_atom("_FT_NORMAL_RECT"), XA_CARDINAL, 32, PropModeReplace, (unsigned char *)v, 4);
                }
                work_area(&wa);
                move_resize(w, wa.left, wa.top, wa.right - wa.left, wa.bottom - wa.top, 1, 1);
            }
            set_net_state(f, 1, "_NET_WM_STATE_MAXIMIZED_VERT", "_NET_WM_STATE_MAXIMIZED_HORZ");
            XMapRaised(d, f);
            break;
        default: /* the show/restore commands */
            if (cmd == SW_RESTORE || cmd == SW_SHOWNORMAL || cmd == SW_SHOWDEFAULT) {
                if (net_state_has(f, "_NET_WM_STATE_MAXIMIZED_VERT")) {
                    set_net_state(f, 0, "_NET_WM_STATE_MAXIMIZED_VERT", "_NET_WM_STATE_MAXIMIZED_HORZ");
                    restore_normal_rect(w, f);
                }
            }
            if (!wm && is_iconic(f)) {
                XDeleteProperty(d, f, ft_atom("WM_STATE"));
                set_net_state(f, 0, "_NET_WM_STATE_HIDDEN", NULL);
            }
            if (cmd == SW_SHOWNOACTIVATE || cmd == SW_SHOWNA) XMapWindow(d, f);
            else XMapRaised(d, f);
            break;
        }
        ft_unlock();
    }
    ft_unlock();
    return was;
}

API BOOL ShowWindow(HWND hwnd, int cmd) { return show_window(hwnd, cmd); }
API BOOL ShowWindowAsync(HWND hwnd, int cmd) { show_window(hwnd, cmd); return IsWindow(hwnd); }

API BOOL BringWindowToTop(HWND hwnd)
{
    Window w = valid_handle(hwnd);
    if (!w) return FALSE;
    XRaiseWindow(ft_lock(), ft_frame(ft_toplevel_of(w)));
    ft_unlock();
    return TRUE;
}

API BOOL InvalidateRect(HWND hwnd, const RECT *r, BOOL erase)
{
    (void)erase;
    Window w = hwnd ? valid_handle(hwnd) : GetDesktopWindow();
    if (!w) return FALSE;
    Display *d = ft_lock();
    if (r) XClearArea(d, w, r->left, r->top, r->right - r->left, r->bottom - r->top, True);
    else XClearArea(d, ft_frame(w), 0, 0, 0, 0, True);
    ft_unlock();
    return TRUE;
}

API BOOL InvalidateRgn(HWND hwnd, HANDLE rgn, BOOL erase) { (void)rgn; return InvalidateRect(hwnd, NULL, erase); }

/* ---- styles ------------------------------------------------------------------------------------- */

#define GWL_WNDPROC (-4)
#define GWL_HINSTANCE (-6)
#define GWL_HWNDPARENT (-8)
#define GWL_ID (-12)
#define GWL_STYLE (-16)
#define GWL_EXSTYLE (-20)
#define GWL_USERDATA (-21)

static long window_long(Window w, int idx)
{
    Window f = ft_frame(w);
    int top = logical_parent(w) == 0;
    switch (idx) {
    case GWL_STYLE: {
        long st = 0;
        if (map_state(f) != IsUnmapped) st |= 0x10000000;                 /* WS_VISIBLE */
        if (!top) st |= 0x40000000;                                        /* WS_CHILD */
        else {
            long decor = 0x7E, funcs = 0x3E;
            Display *d = ft_lock();
            Atom type;
            int format;
            unsigned long n, after;
            unsigned char *data = NULL;
            if (XGetWindowProperty(d, f, ft_atom("_MOTIF_WM_HINTS"), 0, 5, False, AnyPropertyType, &type, &format, &n, &after, &data) == Success && data && n >= 3) {
                long *v = (long *)data;
                if (v[0] & 1) funcs = v[1];
                if (v[0] & 2) decor = v[2];
            }
            if (data) XFree(data);
            ft_unlock();
            if (decor & 0x09) st |= 0x00C00000;                            /* WS_CAPTION */
            else st |= 0x80000000;                                          /* WS_POPUP */
            if ((decor & 0x11) && (funcs & 0x21)) st |= 0x00080000;        /* WS_SYSMENU */
            if ((decor & 0x05) && (funcs & 0x03)) st |= 0x00040000;        /* WS_THICKFRAME */
            if ((decor & 0x21) && (funcs & 0x09)) st |= 0x00020000;        /* WS_MINIMIZEBOX */
            if ((decor & 0x41) && (funcs & 0x11)) st |= 0x00010000;        /* WS_MAXIMIZEBOX */
            if (is_iconic(f)) st |= 0x20000000;                            /* WS_MINIMIZE */
            if (net_state_has(f, "_NET_WM_STATE_MAXIMIZED_VERT")) st |= 0x01000000; /* WS_MAXIMIZE */
        }
        return st;
    }
    case GWL_EXSTYLE: {
        long ex = 0;
        if (top && net_state_has(f, "_NET_WM_STATE_ABOVE")) ex |= 0x8;   /* WS_EX_TOPMOST */
        if (top && net_state_has(f, "_NET_WM_STATE_SKIP_TASKBAR")) ex |= 0x80; /* WS_EX_TOOLWINDOW */
        return ex;
    }
    case GWL_HWNDPARENT:
        return (long)owner_of(w);
    default:
        return 0;
    }
}

static long set_window_long(Window w, int idx, long value)
{
    long old = window_long(w, idx);
    Window f = ft_frame(w);
    Display *d = ft_lock();
    if (idx == GWL_HWNDPARENT) {
        if (value) XSetTransientForHint(d, f, ft_frame(ft_xw((HWND)value)));
        else XDeleteProperty(d, f, XA_WM_TRANSIENT_FOR);
    } else if (idx == GWL_EXSTYLE && ((old ^ value) & 0x8)) {
        set_net_state(f, (value & 0x8) != 0, "_NET_WM_STATE_ABOVE", NULL);
    } else if (idx == GWL_STYLE && ((old ^ value) & 0x10000000)) {
        if (value & 0x10000000) XMapWindow(d, f); else XUnmapWindow(d, f);
    }
    ft_unlock();
    return old;
}

API LONG GetWindowLongA(HWND hwnd, int idx)
{
    if (!ft_lock()) return 0;
    Window w = valid_handle(hwnd);
    long v = w ? window_long(w, idx) : 0;
    ft_unlock();
    return (LONG)v;
}

API LONG GetWindowLongW(HWND hwnd, int idx) { return GetWindowLongA(hwnd, idx); }

API LONG SetWindowLongA(HWND hwnd, int idx, LONG value)
{
    if (!ft_lock()) return 0;
    Window w = valid_handle(hwnd);
    long v = w ? set_window_long(w, idx, idx == GWL_HWNDPARENT ? (long)(uint32_t)value : (long)(uint32_t)value) : 0;
    ft_unlock();
    return (LONG)v;
}

API LONG SetWindowLongW(HWND hwnd, int idx, LONG value) { return SetWindowLongA(hwnd, idx, value); }

API LRESULT CallWindowProcA(void *proc, HWND hwnd, UINT msg, WPARAM wp, LPARAM lp)
{
    typedef LRESULT (*WNDPROC)(HWND, UINT, WPARAM, LPARAM);
    return proc ? ((WNDPROC)proc)(hwnd, msg, wp, lp) : 0;
}

API LRESULT CallWindowProcW(void *proc, HWND hwnd, UINT msg, WPARAM wp, LPARAM lp) { return CallWindowProcA(proc, hwnd, msg, wp, lp); }

typedef struct {
    UINT length, flags, showCmd;
    POINT ptMinPosition, ptMaxPosition;
    RECT rcNormalPosition;
} WINDOWPLACEMENT;

API BOOL GetWindowPlacement(HWND hwnd, WINDOWPLACEMENT *wp)
{
    if (!wp || !ft_lock()) return FALSE;
    Window w = valid_handle(hwnd);
    if (w) {
        Window f = ft_frame(w);
        wp->flags = 0;
        wp->showCmd = is_iconic(f) ? SW_SHOWMINIMIZED : net_state_has(f, "_NET_WM_STATE_MAXIMIZED_VERT") ? SW_MAXIMIZE : SW_SHOWNORMAL;
        wp->ptMinPosition.x = wp->ptMinPosition.y = -1;
        wp->ptMaxPosition.x = wp->ptMaxPosition.y = -1;
        window_rect(w, &wp->rcNormalPosition);
    }
    ft_unlock();
    return w != 0;
}

API BOOL SetWindowPlacement(HWND hwnd, const WINDOWPLACEMENT *wp)
{
    if (!wp) return FALSE;
    Window w = valid_handle(hwnd);
    if (!w) return FALSE;
    const RECT *r = &wp->rcNormalPosition;
    move_resize(w, r->left, r->top, r->right - r->left, r->bottom - r->top, 1, 1);
    show_window(hwnd, (int)wp->showCmd);
    return TRUE;
}

typedef struct {
    DWORD cbSize;
    RECT rcWindow, rcClient;
    DWORD dwStyle, dwExStyle, dwWindowStatus;
    UINT cxWindowBorders, cyWindowBorders;
    WORD atomWindowType, wCreatorVersion;
} WINDOWINFO;

API BOOL GetWindowInfo(HWND hwnd, WINDOWINFO *wi)
{
    if (!wi || !ft_lock()) return FALSE;
    Window w = valid_handle(hwnd);
    if (w) {
        window_rect(w, &wi->rcWindow);
        ft_root_rect(w, &wi->rcClient);
        wi->dwStyle = (DWORD)window_long(w, GWL_STYLE);
        wi->dwExStyle = (DWORD)window_long(w, GWL_EXSTYLE);
        wi->dwWindowStatus = (ft_toplevel_of(w) == ft_toplevel_of(GetForegroundWindow())) ? 1 : 0;
        wi->cxWindowBorders = (UINT)(wi->rcClient.left - wi->rcWindow.left);
        wi->cyWindowBorders = (UINT)(wi->rcWindow.bottom - wi->rcClient.bottom);
        wi->atomWindowType = 0;
        wi->wCreatorVersion = 0x0400;
    }
    ft_unlock();
    return w != 0;
}

/* No Windows scroll bars exist on X windows. */
API BOOL GetScrollInfo(HWND hwnd, int bar, void *si) { (void)hwnd; (void)bar; (void)si; return FALSE; }
API BOOL GetScrollBarInfo(HWND hwnd, LONG id, void *sbi) { (void)hwnd; (void)id; (void)sbi; return FALSE; }
API int GetScrollPos(HWND hwnd, int bar) { (void)hwnd; (void)bar; return 0; }

/* ---- activation and focus ------------------------------------------------------------------------ */

API HWND GetForegroundWindow(void)
{
    Display *d = ft_lock();
    if (!d) return 0;
    Window w = 0;
    Atom type;
    int format;
    unsigned long n, after;
    unsigned char *data = NULL;
    if (XGetWindowProperty(d, ft_root(), ft_atom("_NET_ACTIVE_WINDOW"), 0, 1, False, XA_WINDOW, &type, &format, &n, &after, &data) == Success && data && n == 1)
        w = ((Window *)data)[0];
    if (data) XFree(data);
    if (!w) {
        int revert;
        XGetInputFocus(d, &w, &revert);
        if (w == PointerRoot) {
            /* focus follows the pointer: the top-level window under it */
            Window r, c = 0;
            int rx, ry, wx, wy;
            unsigned mask;
            XQueryPointer(d, ft_root(), &r, &c, &rx, &ry, &wx, &wy, &mask);
            w = c;
        } else if (w == None)
            w = 0;
    }
    HWND r = (w && ft_valid(w)) ? ft_toplevel_of(ft_canon(w)) : 0;
    ft_unlock();
    return r;
}

API HWND GetActiveWindow(void) { return GetForegroundWindow(); }

static BOOL activate(Window w)
{
    Display *d = ft_lock();
    Window top = ft_toplevel_of(w), f = ft_frame(top);
    BOOL ok = FALSE;
    if (top) {
        if (wm_running()) {
            XEvent e;
            memset(&e, 0, sizeof e);
            e.xclient.type = ClientMessage;
            e.xclient.window = f;
            e.xclient.message_type = ft_atom("_NET_ACTIVE_WINDOW");
            e.xclient.format = 32;
            e.xclient.data.l[0] = 2;
            e.xclient.data.l[1] = CurrentTime;
            XSendEvent(d, ft_root(), False, SubstructureRedirectMask | SubstructureNotifyMask, &e);
        }
        XRaiseWindow(d, f);
        if (map_state(f) == IsViewable) {
            XSetInputFocus(d, f, RevertToParent, CurrentTime);
            ok = TRUE;
        }
    }
    ft_unlock();
    return ok;
}

API BOOL SetForegroundWindow(HWND hwnd)
{
    Window w = valid_handle(hwnd);
    return w ? activate(w) : FALSE;
}

API HWND SetActiveWindow(HWND hwnd)
{
    HWND old = GetForegroundWindow();
    Window w = valid_handle(hwnd);
    return (w && activate(w)) ? old : 0;
}

API HWND GetFocus(void)
{
    Display *d = ft_lock();
    if (!d) return 0;
    Window w = 0;
    int revert;
    XGetInputFocus(d, &w, &revert);
    HWND r = (w == PointerRoot || w == None || !ft_valid(w)) ? 0 : ft_canon(w);
    ft_unlock();
    return r;
}

API HWND SetFocus(HWND hwnd)
{
    HWND old = GetFocus();
    Window w = valid_handle(hwnd);
    if (!w) return 0;
    Display *d = ft_lock();
    Window f = ft_frame(w);
    if (map_state(f) == IsViewable) XSetInputFocus(d, f, RevertToParent, CurrentTime);
    ft_unlock();
    return old;
}

static __thread HWND t_capture;
API HWND SetCapture(HWND hwnd) { HWND old = t_capture; t_capture = hwnd; return old; }

/* ---- process and thread ------------------------------------------------------------------------- */

static uint32_t window_pid(Window w)
{
    Display *d = ft_lock();
    uint32_t pid = 0;
    Window cands[3] = { ft_frame(w), ft_frame(ft_toplevel_of(w)), 0 };
    for (int i = 0; i < 2 && !pid; i++) {
        Atom type;
        int format;
        unsigned long n, after;
        unsigned char *data = NULL;
        if (cands[i] && XGetWindowProperty(d, cands[i], ft_atom("_NET_WM_PID"), 0, 1, False, XA_CARDINAL, &type, &format, &n, &after, &data) == Success && data && n == 1)
            pid = (uint32_t)((long *)data)[0];
        if (data) XFree(data);
    }
    if (!pid) pid = ft_xres_pid(d, w);
    ft_unlock();
    return pid;
}

/* The thread id reported for a window is its process id (the main thread's id on Linux). */
API DWORD GetWindowThreadProcessId(HWND hwnd, DWORD *pid)
{
    Window w = valid_handle(hwnd);
    uint32_t p = w ? window_pid(w) : 0;
    if (pid) *pid = p;
    return p;
}

/* X has one input queue for every client: attaching succeeds and changes nothing. */
API BOOL AttachThreadInput(DWORD attach, DWORD to, BOOL on) { (void)on; return attach != 0 && to != 0; }

/* ---- messages ------------------------------------------------------------------------------------- */

#define WM_NULL 0x0000
#define WM_SETTEXT 0x000C
#define WM_GETTEXT 0x000D
#define WM_GETTEXTLENGTH 0x000E
#define WM_CLOSE 0x0010
#define WM_QUIT 0x0012
#define WM_SYSCOMMAND 0x0112
#define SC_SIZE 0xF000
#define SC_MOVE 0xF010
#define SC_MINIMIZE 0xF020
#define SC_MAXIMIZE 0xF030
#define SC_CLOSE 0xF060
#define SC_RESTORE 0xF120

static void close_window(Window w)
{
    Display *d = ft_lock();
    Window f = ft_frame(w);
    Atom *protos = NULL, del = ft_atom("WM_DELETE_WINDOW");
    int n = 0, has = 0;
    if (XGetWMProtocols(d, f, &protos, &n)) {
        for (int i = 0; i < n; i++) if (protos[i] == del) has = 1;
        XFree(protos);
    }
    if (has) {
        XEvent e;
        memset(&e, 0, sizeof e);
        e.xclient.type = ClientMessage;
        e.xclient.window = f;
        e.xclient.message_type = ft_atom("WM_PROTOCOLS");
        e.xclient.format = 32;
        e.xclient.data.l[0] = del;
        e.xclient.data.l[1] = CurrentTime;
        XSendEvent(d, f, False, NoEventMask, &e);
    } else
        XDestroyWindow(d, f);
    ft_unlock();
}

/* Any other message goes to the window's own program as Mono's WinForms driver posts messages
   between its threads (a _SWF_PostMessageAtom client message: hwnd, msg, wParam, lParam), which
   that program's message loop hands to the control's WndProc. */
static BOOL post_to_window(Window w, UINT msg, WPARAM wp, LPARAM lp)
{
    Display *d = ft_lock();
    XEvent e;
    memset(&e, 0, sizeof e);
    e.xclient.type = ClientMessage;
    e.xclient.window = w;
    e.xclient.message_type = ft_atom("_SWF_PostMessageAtom");
    e.xclient.format = 32;
    e.xclient.data.l[0] = (long)w;
    e.xclient.data.l[1] = (long)msg;
    e.xclient.data.l[2] = (long)wp;
    e.xclient.data.l[3] = (long)lp;
    Status s = XSendEvent(d, w, False, NoEventMask, &e);
    XFlush(d);
    ft_unlock();
    return s != 0;
}

static LRESULT send_message(HWND hwnd, UINT msg, WPARAM wp, LPARAM lp, int wide, int post)
{
    if (hwnd == 0xFFFF || hwnd == 0xFFFFFFFF) return 0;   /* HWND_BROADCAST */
    Window w = valid_handle(hwnd);
    if (!w) return 0;
    switch (msg) {
    case WM_NULL:
        return post ? TRUE : 0;
    case WM_GETTEXT: {
        if (post || !lp) return 0;
        char *s = text_of(hwnd);
        if (!s) return 0;
        int n = wide ? ft_u2w(s, (WCHAR *)lp, (int)wp) : ft_copy_a(s, (char *)lp, (int)wp);
        free(s);
        return n;
    }
    case WM_GETTEXTLENGTH:
        return post ? 0 : (wide ? GetWindowTextLengthW(hwnd) : GetWindowTextLengthA(hwnd));
    case WM_SETTEXT:
        if (post) return 0;
        return wide ? SetWindowTextW(hwnd, (const WCHAR *)lp) : SetWindowTextA(hwnd, (const char *)lp);
    case WM_CLOSE:
        close_window(w);
        return post ? TRUE : 0;
    case WM_SYSCOMMAND:
        switch (wp & 0xFFF0) {
        case SC_CLOSE: close_window(w); return post ? TRUE : 0;
        case SC_MINIMIZE: show_window(hwnd, SW_MINIMIZE); return post ? TRUE : 0;
        case SC_MAXIMIZE: show_window(hwnd, SW_MAXIMIZE); return post ? TRUE : 0;
        case SC_RESTORE: show_window(hwnd, SW_RESTORE); return post ? TRUE : 0;
        }
        /* fall through */
    default: {
        BOOL ok = post_to_window(w, msg, wp, lp);
        return post ? ok : 0;
    }
    }
}

API LRESULT SendMessageA(HWND h, UINT m, WPARAM wp, LPARAM lp) { return send_message(h, m, wp, lp, 0, 0); }
API LRESULT SendMessageW(HWND h, UINT m, WPARAM wp, LPARAM lp) { return send_message(h, m, wp, lp, 1, 0); }
API BOOL PostMessageA(HWND h, UINT m, WPARAM wp, LPARAM lp) { return (BOOL)send_message(h, m, wp, lp, 0, 1); }
API BOOL PostMessageW(HWND h, UINT m, WPARAM wp, LPARAM lp) { return (BOOL)send_message(h, m, wp, lp, 1, 1); }

static LRESULT send_timeout(HWND h, UINT m, WPARAM wp, LPARAM lp, UINT flags, UINT timeout, uintptr_t *result, int wide)
{
    (void)flags; (void)timeout;
    if (!IsWindow(h)) { ft_set_error(ERROR_INVALID_WINDOW_HANDLE); if (result) *result = 0; return 0; }
    LRESULT r = send_message(h, m, wp, lp, wide, 0);
    if (result) *result = (uintptr_t)r;
    return 1;
}

API LRESULT SendMessageTimeoutA(HWND h, UINT m, WPARAM wp, LPARAM lp, UINT f, UINT t, uintptr_t *r) { return send_timeout(h, m, wp, lp, f, t, r, 0); }
API LRESULT SendMessageTimeoutW(HWND h, UINT m, WPARAM wp, LPARAM lp, UINT f, UINT t, uintptr_t *r) { return send_timeout(h, m, wp, lp, f, t, r, 1); }

/* Registered messages are numbered from the X atom of their name, so every program on the display
   gets the same number for the same name (0xC000..0xFFFF as on Windows). */
static UINT register_message(const char *name)
{
    if (!name || !*name) { ft_set_error(ERROR_INVALID_PARAMETER); return 0; }
    char buf[300];
    snprintf(buf, sizeof buf, "FTWIN32_WM_%s", name);
    Display *d = ft_lock();
    if (!d) return 0;
    Atom a = XInternAtom(d, buf, False);
    ft_unlock();
    return 0xC000 + (UINT)(a % 0x4000);
}

API UINT RegisterWindowMessageA(const char *name) { return register_message(name); }
API UINT RegisterWindowMessageW(const WCHAR *name) { char *s = ft_w2u(name); UINT r = register_message(s); free(s); return r; }

/* Hot keys need a window manager's notifications this host does not give. The shell hook
   (RegisterShellHookWindow, DeregisterShellHookWindow) is in shellhook.c. */
API BOOL RegisterHotKey(HWND hwnd, int id, UINT mods, UINT vk) { (void)hwnd; (void)id; (void)mods; (void)vk; ft_set_error(1409); return FALSE; }
API BOOL UnregisterHotKey(HWND hwnd, int id) { (void)hwnd; (void)id; ft_set_error(1419); return FALSE; }

/* ---- system menu -------------------------------------------------------------------------------- */

/* Each window's system menu is kept here; its Close item decides whether the window manager may
   offer closing (MWM_FUNC_CLOSE in _MOTIF_WM_HINTS), applied by DrawMenuBar. */
typedef struct { UINT id, state, type; } menuitem;
typedef struct { Window owner; int n; menuitem items[16]; } sysmenu;

static sysmenu g_menus[64];
static int g_nmenus;

#define MENU_HANDLE_BASE 0x00F00000u
#define MFS_GRAYED 0x3
#define MF_BYPOSITION 0x400
#define MIIM_STATE 0x1
#define MIIM_ID 0x2
#define MIIM_TYPE 0x10
#define MIIM_FTYPE 0x100
#define MFT_SEPARATOR 0x800

static sysmenu *menu_of(HANDLE h)
{
    uint32_t v = (uint32_t)h;
    if (v < MENU_HANDLE_BASE || v >= MENU_HANDLE_BASE + (uint32_t)g_nmenus) return NULL;
    return &g_menus[v - MENU_HANDLE_BASE];
}

API HANDLE GetSystemMenu(HWND hwnd, BOOL revert)
{
    Window w = valid_handle(hwnd);
    if (!w) return 0;
    int i;
    for (i = 0; i < g_nmenus; i++) if (g_menus[i].owner == w) break;
    if (i == g_nmenus) {
        if (g_nmenus == 64) return 0;
        g_nmenus++;
        revert = TRUE;
    }
    if (revert) {
        static const UINT ids[] = { SC_RESTORE, SC_MOVE, SC_SIZE, SC_MINIMIZE, SC_MAXIMIZE, 0, SC_CLOSE };
        sysmenu *m = &g_menus[i];
        m->owner = w;
        m->n = 7;
        for (int k = 0; k < 7; k++) {
            m->items[k].id = ids[k];
            m->items[k].state = 0;
            m->items[k].type = ids[k] ? 0 : MFT_SEPARATOR;
        }
    }
    return MENU_HANDLE_BASE + (HANDLE)i;
}

API int GetMenuItemCount(HANDLE hmenu)
{
    sysmenu *m = menu_of(hmenu);
    return m ? m->n : -1;
}

static menuitem *find_item(sysmenu *m, UINT item, BOOL bypos)
{
    if (!m) return NULL;
    if (bypos) return item < (UINT)m->n ? &m->items[item] : NULL;
    for (int i = 0; i < m->n; i++) if (m->items[i].id == item) return &m->items[i];
    return NULL;
}

/* MENUITEMINFO: cbSize, fMask, fType, fState, wID are the first five UINTs in every layout. */
API BOOL GetMenuItemInfoA(HANDLE hmenu, UINT item, BOOL bypos, UINT *mii)
{
    menuitem *it = find_item(menu_of(hmenu), item, bypos);
    if (!it || !mii) { ft_set_error(1456); return FALSE; }
    if (mii[1] & MIIM_STATE) mii[3] = it->state;
    if (mii[1] & MIIM_ID) mii[4] = it->id;
    if (mii[1] & (MIIM_TYPE | MIIM_FTYPE)) mii[2] = it->type;
    return TRUE;
}

API BOOL GetMenuItemInfoW(HANDLE hmenu, UINT item, BOOL bypos, UINT *mii) { return GetMenuItemInfoA(hmenu, item, bypos, mii); }

API BOOL SetMenuItemInfoA(HANDLE hmenu, UINT item, BOOL bypos, const UINT *mii)
{
    menuitem *it = find_item(menu_of(hmenu), item, bypos);
    if (!it || !mii) { ft_set_error(1456); return FALSE; }
    if (mii[1] & MIIM_STATE) it->state = mii[3];
    if (mii[1] & MIIM_ID) it->id = mii[4];
    if (mii[1] & MIIM_FTYPE) it->type = mii[2];
    return TRUE;
}

API BOOL SetMenuItemInfoW(HANDLE hmenu, UINT item, BOOL bypos, const UINT *mii) { return SetMenuItemInfoA(hmenu, item, bypos, mii); }

API BOOL RemoveMenu(HANDLE hmenu, UINT item, UINT flags)
{
    sysmenu *m = menu_of(hmenu);
    menuitem *it = find_item(m, item, (flags & MF_BYPOSITION) != 0);
    if (!it) return FALSE;
    int idx = (int)(it - m->items);
    memmove(&m->items[idx], &m->items[idx + 1], (m->n - idx - 1) * sizeof(menuitem));
    m->n--;
    return TRUE;
}

API BOOL DrawMenuBar(HWND hwnd)
{
    Window w = valid_handle(hwnd);
    if (!w) return FALSE;
    sysmenu *m = NULL;
    for (int i = 0; i < g_nmenus; i++) if (g_menus[i].owner == w) m = &g_menus[i];
    if (!m) return TRUE;
    menuitem *close = find_item(m, SC_CLOSE, FALSE);
    int can_close = close && !(close->state & MFS_GRAYED);
    Display *d = ft_lock();
    Window f = ft_frame(w);
    long hints[5] = { 1 | 2, 0x3E, 0x7E, 0, 0 };
    Atom type, prop = ft_atom("_MOTIF_WM_HINTS");
    int format;
    unsigned long n, after;
    unsigned char *data = NULL;
    if (XGetWindowProperty(d, f, prop, 0, 5, False, AnyPropertyType, &type, &format, &n, &after, &data) == Success && data && n >= 3)
        for (unsigned long i = 0; i < n && i < 5; i++) hints[i] = ((long *)data)[i];
    if (data) XFree(data);
    if (!(hints[0] & 1)) { hints[0] |= 1; hints[1] = 0x3E; }
    if (hints[1] & 1) hints[1] = 0x3E;   /* MWM_FUNC_ALL: spell the functions out */
    if (can_close) hints[1] |= 0x20; else hints[1] &= ~0x20L;
    XChangeProperty(d, f, prop, prop, 32, PropModeReplace, (unsigned char *)hints, 5);
    ft_unlock();
    return TRUE;
}

/* ---- cursor ------------------------------------------------------------------------------------- */

API BOOL GetCursorPos(POINT *p)
{
    Display *d = ft_lock();
    if (!d || !p) { if (d) ft_unlock(); return FALSE; }
    Window r, c;
    int rx, ry, wx, wy;
    unsigned mask;
    BOOL ok = XQueryPointer(d, ft_root(), &r, &c, &rx, &ry, &wx, &wy, &mask);
    p->x = rx;
    p->y = ry;
    ft_unlock();
    return ok;
}

API BOOL SetCursorPos(int x, int y)
{
    Display *d = ft_lock();
    if (!d) return FALSE;
    XWarpPointer(d, None, ft_root(), 0, 0, 0, 0, x, y);
    ft_unlock();
    return TRUE;
}

/* ---- key state ---------------------------------------------------------------------------------- */

/* GetAsyncKeyState: the high bit while the key or mouse button is down (XQueryPointer's buttons,
   XQueryKeymap), the low bit when it went down since the last call. X keeps no such memory: from
   the first call on, a thread of the library notes every press of a button or key (XInput 2 raw
   events, on a connection of its own), whichever program's window it went to. */
static pthread_mutex_t g_keys_lock = PTHREAD_MUTEX_INITIALIZER;
static unsigned char g_button_pressed[32], g_keycode_pressed[256];
static int g_keys_watched;

static void key_went_down(int button, unsigned keycode)
{
    pthread_mutex_lock(&g_keys_lock);
    if (button > 0 && button < 32) g_button_pressed[button] = 1;
    else if (keycode < 256) g_keycode_pressed[keycode] = 1;
    pthread_mutex_unlock(&g_keys_lock);
}

static void *watch_keys(void *arg)
{
    for (;;) {
        XEvent e;
        XNextEvent((Display *)arg, &e);
    }
    return NULL;
}

API short GetAsyncKeyState(int vk)
{
    static const int buttons[] = { 0, Button1, Button3, 0, Button2 };   /* VK_LBUTTON, VK_RBUTTON, VK_MBUTTON */
    static const unsigned masks[] = { 0, Button1Mask, Button3Mask, 0, Button2Mask };
    if (vk <= 0 || vk > 255) return 0;
    Display *d = ft_lock();
    if (!d) return 0;
    Window r, c;
    int rx, ry, wx, wy, down, button = vk < 5 ? buttons[vk] : 0;
    unsigned mask = 0;
    char keys[32] = { 0 };
    KeySym ks = ft_vk_to_keysym((unsigned)vk);
    KeyCode kc = button || ks == NoSymbol ? 0 : XKeysymToKeycode(d, ks);
    if (button) {
        XQueryPointer(d, ft_root(), &r, &c, &rx, &ry, &wx, &wy, &mask);
        down = (mask & masks[vk]) != 0;
    } else {
        XQueryKeymap(d, keys);
        down = kc && (keys[kc / 8] & (1 << (kc % 8)));
    }
    ft_unlock();

    pthread_mutex_lock(&g_keys_lock);
    if (!g_keys_watched) {
        Display *w = XOpenDisplay(NULL);
        pthread_t t;
        g_keys_watched = 1;
        if (w && ft_xi_watch_presses(w, key_went_down) && pthread_create(&t, NULL, watch_keys, w) == 0) pthread_detach(t);
    }
    unsigned char *pressed = button ? &g_button_pressed[button] : kc ? &g_keycode_pressed[kc] : NULL;
    short state = (short)((down ? 0x8000 : 0) | (pressed && *pressed ? 1 : 0));
    if (pressed) *pressed = 0;
    pthread_mutex_unlock(&g_keys_lock);
    return state;
}

static UINT g_dblclick = 500;
API BOOL SetDoubleClickTime(UINT ms) { g_dblclick = ms ? ms : 500; return TRUE; }

/* ---- metrics, colours, parameters ----------------------------------------------------------------- */

API int GetSystemMetrics(int idx)
{
    switch (idx) {
    case 0: case 16: case 61: case 78: return ft_screen_w();            /* CXSCREEN, CXFULLSCREEN, CXMAXIMIZED, CXVIRTUALSCREEN */
    case 1: case 62: case 79: return ft_screen_h();                      /* CYSCREEN, CYMAXIMIZED, CYVIRTUALSCREEN */
    case 17: return ft_screen_h() - 23;                                  /* CYFULLSCREEN */
    case 2: case 3: case 9: case 10: case 20: case 21: return 17;        /* scroll bars and thumbs */
    case 4: return 23;                                                   /* CYCAPTION */
    case 5: case 6: return 1;                                            /* CXBORDER, CYBORDER */
    case 7: case 8: return 3;                                            /* CXDLGFRAME, CYDLGFRAME */
    case 11: case 12: case 13: case 14: return 32;                       /* icons, cursors */
    case 15: return 20;                                                  /* CYMENU */
    case 19: return 1;                                                   /* MOUSEPRESENT */
    case 23: return 0;                                                   /* SWAPBUTTON */
    case 28: return 136;                                                 /* CXMIN */
    case 29: return 39;                                                  /* CYMIN */
    case 30: case 31: return 36;                                         /* CXSIZE, CYSIZE */
    case 32: case 33: return 4;                                          /* CXFRAME, CYFRAME */
    case 36: case 37: return 4;                                          /* CXDOUBLECLK, CYDOUBLECLK */
    case 43: return 3;                                                   /* CMOUSEBUTTONS */
    case 45: case 46: return 2;                                          /* CXEDGE, CYEDGE */
    case 49: case 50: return 16;                                         /* small icons */
    case 76: case 77: return 0;                                          /* X/YVIRTUALSCREEN */
    case 80: return 1;                                                   /* CMONITORS */
    case 81: return 1;                                                   /* SAMEDISPLAYFORMAT */
    case 75: return 1;                                                   /* MOUSEWHEELPRESENT */
    default: return 0;
    }
}

API DWORD GetSysColor(int idx)
{
    static const DWORD colors[31] = {
        0xC8C8C8, 0x000000, 0xD1B499, 0xDBCDBF, 0xF0F0F0, 0xFFFFFF, 0x646464, 0x000000, 0x000000, 0x000000,
        0xB4B4B4, 0xFCF7F4, 0xABABAB, 0xD77800, 0xFFFFFF, 0xF0F0F0, 0xA0A0A0, 0x6D6D6D, 0x000000, 0x000000,
        0xFFFFFF, 0x696969, 0xE3E3E3, 0x000000, 0xE1FFFF, 0x000000, 0xCC6600, 0xEAD1B9, 0xF2E4D7, 0xD77800,
        0xF0F0F0 };
    return (idx >= 0 && idx < 31) ? colors[idx] : 0;
}

typedef struct { UINT cbSize; HWND hWnd; UINT uCallbackMessage; UINT uEdge; RECT rc; LPARAM lParam; } APPBARDATA;

/* No task bar on this display. */
API uintptr_t SHAppBarMessage(DWORD msg, APPBARDATA *data) { (void)msg; (void)data; return 0; }

#define SPI_GETWORKAREA 0x0030

API BOOL SystemParametersInfoA(UINT action, UINT param, void *pv, UINT ini)
{
    (void)param; (void)ini;
    if (action == SPI_GETWORKAREA && pv) { work_area((RECT *)pv); return TRUE; }
    ft_set_error(ERROR_INVALID_PARAMETER);
    return FALSE;
}

API BOOL SystemParametersInfoW(UINT action, UINT param, void *pv, UINT ini) { return SystemParametersInfoA(action, param, pv, ini); }

/* ---- desktops ------------------------------------------------------------------------------------- */

/* The input desktop can be opened while the display is reachable. */
API HANDLE OpenInputDesktop(DWORD flags, BOOL inherit, DWORD access)
{
    (void)flags; (void)inherit; (void)access;
    Display *d = ft_lock();
    if (!d) { ft_set_error(ERROR_ACCESS_DENIED); return 0; }
    ft_unlock();
    return 0x00E00001;
}

API BOOL CloseDesktop(HANDLE h) { return h == 0x00E00001; }

/* Logging off, restarting or shutting down the host is not done: the privilege is not held. */
API BOOL ExitWindowsEx(UINT flags, DWORD reason) { (void)flags; (void)reason; ft_set_error(ERROR_PRIVILEGE_NOT_HELD); return FALSE; }
/* This host's desktop has no lock screen: locking asks nothing of the session and leaves it as it is. */
API BOOL LockWorkStation(void) { return TRUE; }

/* ---- keyboard and mouse input --------------------------------------------------------------------- */

unsigned ft_vk_to_keysym(unsigned vk)
{
    if (vk >= 'A' && vk <= 'Z') return XK_a + (vk - 'A');
    if (vk >= '0' && vk <= '9') return XK_0 + (vk - '0');
    if (vk >= 0x60 && vk <= 0x69) return XK_KP_0 + (vk - 0x60);
    if (vk >= 0x70 && vk <= 0x87) return XK_F1 + (vk - 0x70);
    switch (vk) {
    case 0x08: return XK_BackSpace; case 0x09: return XK_Tab; case 0x0C: return XK_Clear; case 0x0D: return XK_Return;
    case 0x10: case 0xA0: return XK_Shift_L; case 0xA1: return XK_Shift_R;
    case 0x11: case 0xA2: return XK_Control_L; case 0xA3: return XK_Control_R;
    case 0x12: case 0xA4: return XK_Alt_L; case 0xA5: return XK_Alt_R;
    case 0x13: return XK_Pause; case 0x14: return XK_Caps_Lock; case 0x1B: return XK_Escape; case 0x20: return XK_space;
    case 0x21: return XK_Page_Up; case 0x22: return XK_Page_Down; case 0x23: return XK_End; case 0x24: return XK_Home;
    case 0x25: return XK_Left; case 0x26: return XK_Up; case 0x27: return XK_Right; case 0x28: return XK_Down;
    case 0x2C: return XK_Print; case 0x2D: return XK_Insert; case 0x2E: return XK_Delete; case 0x2F: return XK_Help;
    case 0x5B: return XK_Super_L; case 0x5C: return XK_Super_R; case 0x5D: return XK_Menu;
    case 0x6A: return XK_KP_Multiply; case 0x6B: return XK_KP_Add; case 0x6C: return XK_KP_Separator;
    case 0x6D: return XK_KP_Subtract; case 0x6E: return XK_KP_Decimal; case 0x6F: return XK_KP_Divide;
    case 0x90: return XK_Num_Lock; case 0x91: return XK_Scroll_Lock;
    case 0xBA: return XK_semicolon; case 0xBB: return XK_equal; case 0xBC: return XK_comma; case 0xBD: return XK_minus;
    case 0xBE: return XK_period; case 0xBF: return XK_slash; case 0xC0: return XK_grave; case 0xDB: return XK_bracketleft;
    case 0xDC: return XK_backslash; case 0xDD: return XK_bracketright; case 0xDE: return XK_apostrophe;
    default: return NoSymbol;
    }
}

/* US layout: virtual key and shift state (high byte 1) of a character; -1 when none. */
static short vk_scan(int ch)
{
    static const char *shifted_digits = ")!@#$%^&*(";
    if (ch >= 'a' && ch <= 'z') return (short)(ch - 'a' + 'A');
    if (ch >= 'A' && ch <= 'Z') return (short)(0x100 | ch);
    if (ch >= '0' && ch <= '9') return (short)ch;
    for (int i = 0; i < 10; i++) if (shifted_digits[i] == ch) return (short)(0x100 | ('0' + i));
    static const struct { char c; short vk; } t[] = {
        {' ', 0x20}, {'\t', 0x09}, {'\r', 0x0D}, {'\n', 0x0D}, {'\b', 0x08}, {27, 0x1B},
        {';', 0xBA}, {':', 0x1BA}, {'=', 0xBB}, {'+', 0x1BB}, {',', 0xBC}, {'<', 0x1BC}, {'-', 0xBD}, {'_', 0x1BD},
        {'.', 0xBE}, {'>', 0x1BE}, {'/', 0xBF}, {'?', 0x1BF}, {'`', 0xC0}, {'~', 0x1C0}, {'[', 0xDB}, {'{', 0x1DB},
        {'\\', 0xDC}, {'|', 0x1DC}, {']', 0xDD}, {'}', 0x1DD}, {'\'', 0xDE}, {'"', 0x1DE} };
    for (size_t i = 0; i < sizeof t / sizeof t[0]; i++) if (t[i].c == ch) return t[i].vk;
    return -1;
}

API short VkKeyScanA(char ch) { return vk_scan((unsigned char)ch); }
API short VkKeyScanW(WCHAR ch) { return vk_scan(ch); }

/* Scan codes are the X keycodes less 8 (the evdev/xfree86 convention). */

/* A key press or release of keysym ks; a keysym without a key is put on a spare keycode for the
   event. Lock held. */
static void fake_keysym(Display *d, KeySym ks, int press)
{
    KeyCode kc = XKeysymToKeycode(d, ks);
    if (!kc) {
        int min, max, per;
        XDisplayKeycodes(d, &min, &max);
        KeySym *map = XGetKeyboardMapping(d, (KeyCode)min, max - min + 1, &per);
        for (int k = max; k >= min && !kc; k--) {
            int empty = 1;
            for (int j = 0; j < per; j++) if (map[(k - min) * per + j] != NoSymbol) empty = 0;
            if (empty) kc = (KeyCode)k;
        }
        XFree(map);
        if (!kc) return;
        KeySym syms[2] = { ks, ks };
        XChangeKeyboardMapping(d, kc, 2, syms, 1);
        XSync(d, False);
    }
    int shift = XkbKeycodeToKeysym(d, kc, 0, 0) != ks && XkbKeycodeToKeysym(d, kc, 0, 1) == ks;
    KeyCode shiftkc = XKeysymToKeycode(d, XK_Shift_L);
    if (shift && press) ft_xtest_fake(d, KeyPress, shiftkc, 0, 0);
    ft_xtest_fake(d, press ? KeyPress : KeyRelease, kc, 0, 0);
    if (shift && !press) ft_xtest_fake(d, KeyRelease, shiftkc, 0, 0);
}

#define KEYEVENTF_KEYUP 0x2
#define KEYEVENTF_UNICODE 0x4
#define KEYEVENTF_SCANCODE 0x8

static void key_event(Display *d, WORD vk, WORD scan, DWORD flags)
{
    int press = !(flags & KEYEVENTF_KEYUP);
    KeySym ks;
    if (flags & KEYEVENTF_UNICODE) ks = scan < 0x100 ? scan : (0x01000000 | scan);
    else if (flags & KEYEVENTF_SCANCODE) {
        ft_xtest_fake(d, press ? KeyPress : KeyRelease, scan + 8, 0, 0);
        return;
    } else ks = ft_vk_to_keysym(vk);
    if (ks != NoSymbol) fake_keysym(d, ks, press);
}

#define MOUSEEVENTF_MOVE 0x1
#define MOUSEEVENTF_LEFTDOWN 0x2
#define MOUSEEVENTF_LEFTUP 0x4
#define MOUSEEVENTF_RIGHTDOWN 0x8
#define MOUSEEVENTF_RIGHTUP 0x10
#define MOUSEEVENTF_MIDDLEDOWN 0x20
#define MOUSEEVENTF_MIDDLEUP 0x40
#define MOUSEEVENTF_XDOWN 0x80
#define MOUSEEVENTF_XUP 0x100
#define MOUSEEVENTF_WHEEL 0x800
#define MOUSEEVENTF_HWHEEL 0x1000
#define MOUSEEVENTF_ABSOLUTE 0x8000

static void mouse_input(Display *d, LONG dx, LONG dy, DWORD data, DWORD flags)
{
    if (flags & MOUSEEVENTF_MOVE) {
        int x, y;
        if (flags & MOUSEEVENTF_ABSOLUTE) {
            x = (int)(((long long)dx * DisplayWidth(d, DefaultScreen(d))) / 65536);
            y = (int)(((long long)dy * DisplayHeight(d, DefaultScreen(d))) / 65536);
        } else {
            Window r, c;
            int wx, wy;
            unsigned mask;
            XQueryPointer(d, ft_root(), &r, &c, &x, &y, &wx, &wy, &mask);
            x += dx;
            y += dy;
        }
        ft_xtest_fake(d, MotionNotify, 0, x, y);
    }
    if (flags & MOUSEEVENTF_LEFTDOWN) ft_xtest_fake(d, ButtonPress, 1, 0, 0);
    if (flags & MOUSEEVENTF_LEFTUP) ft_xtest_fake(d, ButtonRelease, 1, 0, 0);
    if (flags & MOUSEEVENTF_RIGHTDOWN) ft_xtest_fake(d, ButtonPress, 3, 0, 0);
    if (flags & MOUSEEVENTF_RIGHTUP) ft_xtest_fake(d, ButtonRelease, 3, 0, 0);
    if (flags & MOUSEEVENTF_MIDDLEDOWN) ft_xtest_fake(d, ButtonPress, 2, 0, 0);
    if (flags & MOUSEEVENTF_MIDDLEUP) ft_xtest_fake(d, ButtonRelease, 2, 0, 0);
    if (flags & MOUSEEVENTF_XDOWN) ft_xtest_fake(d, ButtonPress, (data & 2) ? 9 : 8, 0, 0);
    if (flags & MOUSEEVENTF_XUP) ft_xtest_fake(d, ButtonRelease, (data & 2) ? 9 : 8, 0, 0);
    if (flags & (MOUSEEVENTF_WHEEL | MOUSEEVENTF_HWHEEL)) {
        int delta = (int32_t)data, steps = abs(delta) / 120;
        if (steps == 0 && delta) steps = 1;
        int button = (flags & MOUSEEVENTF_WHEEL) ? (delta > 0 ? 4 : 5) : (delta > 0 ? 7 : 6);
        for (int i = 0; i < steps; i++) {
            ft_xtest_fake(d, ButtonPress, button, 0, 0);
            ft_xtest_fake(d, ButtonRelease, button, 0, 0);
        }
    }
}

API void keybd_event(BYTE vk, BYTE scan, DWORD flags, uintptr_t extra)
{
    (void)extra;
    Display *d = ft_lock();
    if (!d) return;
    key_event(d, vk, scan, flags);
    ft_unlock();
}

API void mouse_event(DWORD flags, DWORD dx, DWORD dy, DWORD data, uintptr_t extra)
{
    (void)extra;
    Display *d = ft_lock();
    if (!d) return;
    mouse_input(d, (LONG)dx, (LONG)dy, data, flags);
    ft_unlock();
}

/* INPUT as the caller laid it out: 40 bytes (64-bit Windows: union at offset 8) or 28/32 bytes
   (32-bit layout: union at offset 4). */
API UINT SendInput(UINT n, const BYTE *inputs, int cb)
{
    if (!inputs || (cb != 40 && cb != 28 && cb != 32)) { ft_set_error(ERROR_INVALID_PARAMETER); return 0; }
    Display *d = ft_lock();
    if (!d) return 0;
    int u = (cb == 40) ? 8 : 4;
    UINT done = 0;
    for (UINT i = 0; i < n; i++) {
        const BYTE *in = inputs + (size_t)i * cb;
        DWORD type;
        memcpy(&type, in, 4);
        if (type == 0) {            /* INPUT_MOUSE */
            LONG dx, dy;
            DWORD data, flags;
            memcpy(&dx, in + u, 4);
            memcpy(&dy, in + u + 4, 4);
            memcpy(&data, in + u + 8, 4);
            memcpy(&flags, in + u + 12, 4);
            mouse_input(d, dx, dy, data, flags);
        } else if (type == 1) {     /* INPUT_KEYBOARD */
            WORD vk, scan;
            DWORD flags;
            memcpy(&vk, in + u, 2);
            memcpy(&scan, in + u + 2, 2);
            memcpy(&flags, in + u + 4, 4);
            key_event(d, vk, scan, flags);
        }
        done++;
    }
    ft_unlock();
    return done;
}
