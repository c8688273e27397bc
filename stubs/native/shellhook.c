/*
 * Stand-in for the Windows API DLLs (see ftwin32.h): the shell hook of user32
 * (RegisterShellHookWindow, DeregisterShellHookWindow). A window registered here is posted the
 * message RegisterWindowMessage("SHELLHOOK") with wParam HSHELL_WINDOWCREATED and lParam the
 * window's handle when a top-level window of the display is first shown, and HSHELL_WINDOWDESTROYED
 * when it is destroyed. A thread with its own X connection watches the root window's children
 * (SubstructureNotify: MapNotify, DestroyNotify); menus and tooltips (override-redirect) are left
 * out, as the shell leaves out popups. The top-level windows are the root's children, as they are
 * on a display without a window manager (Xvfb).
 */
#include "ftwin32.h"
#include <pthread.h>
#include <stdlib.h>

#define HSHELL_WINDOWCREATED 1
#define HSHELL_WINDOWDESTROYED 2

API UINT RegisterWindowMessageA(const char *name);
API BOOL PostMessageA(HWND h, UINT m, WPARAM wp, LPARAM lp);

static pthread_mutex_t g_hook_lock = PTHREAD_MUTEX_INITIALIZER;
static HWND *g_hooks;                       /* registered windows */
static int g_nhooks, g_caphooks;
static struct shown { Window w; Window handle; } *g_shown;   /* root children seen mapped */
static int g_nshown, g_capshown;
static int g_started;

static int shown_index(Window w)
{
    for (int i = 0; i < g_nshown; i++)
        if (g_shown[i].w == w) return i;
    return -1;
}

static void remember(Window w, Window handle)
{
    if (g_nshown == g_capshown) {
        g_capshown = g_capshown ? 2 * g_capshown : 64;
        g_shown = realloc(g_shown, sizeof *g_shown * (size_t)g_capshown);
    }
    g_shown[g_nshown].w = w;
    g_shown[g_nshown].handle = handle;
    g_nshown++;
}

static void announce(WPARAM code, Window handle)
{
    UINT msg = RegisterWindowMessageA("SHELLHOOK");
    pthread_mutex_lock(&g_hook_lock);
    int n = g_nhooks;
    HWND *hooks = malloc(sizeof *hooks * (size_t)(n ? n : 1));
    for (int i = 0; i < n; i++) hooks[i] = g_hooks[i];
    pthread_mutex_unlock(&g_hook_lock);
    for (int i = 0; i < n; i++) PostMessageA(hooks[i], msg, code, (LPARAM)handle);
    free(hooks);
}

/* The handle a program sees for root child w (a Mono whole window -> its client window). */
static Window handle_of(Window w)
{
    if (!ft_lock()) return w;
    Window h = ft_canon(w);
    ft_unlock();
    return h;
}

static void *watch(void *arg)
{
    Display *d = arg;
    Window root = DefaultRootWindow(d);
    XSelectInput(d, root, SubstructureNotifyMask);

    /* windows already shown: no announcement, but their destruction is reported */
    Window parent, *kids = NULL;
    unsigned n = 0;
    if (XQueryTree(d, root, &root, &parent, &kids, &n)) {
        for (unsigned i = 0; i < n; i++) {
            XWindowAttributes a;
            if (XGetWindowAttributes(d, kids[i], &a) && a.map_state != IsUnmapped && !a.override_redirect)
                remember(kids[i], 0);
        }
        if (kids) XFree(kids);
    }
    for (int i = 0; i < g_nshown; i++) g_shown[i].handle = handle_of(g_shown[i].w);

    for (;;) {
        XEvent e;
        XNextEvent(d, &e);
        if (e.type == MapNotify && e.xmap.event == root && !e.xmap.override_redirect) {
            if (shown_index(e.xmap.window) >= 0) continue;
            Window h = handle_of(e.xmap.window);
            remember(e.xmap.window, h);
            announce(HSHELL_WINDOWCREATED, h);
        } else if (e.type == DestroyNotify && e.xdestroywindow.event == root) {
            int i = shown_index(e.xdestroywindow.window);
            if (i < 0) continue;
            Window h = g_shown[i].handle;
            g_shown[i] = g_shown[--g_nshown];
            announce(HSHELL_WINDOWDESTROYED, h);
        }
    }
    return NULL;
}

API BOOL RegisterShellHookWindow(HWND hwnd)
{
    if (!hwnd) return FALSE;
    pthread_mutex_lock(&g_hook_lock);
    for (int i = 0; i < g_nhooks; i++)
        if (g_hooks[i] == hwnd) { pthread_mutex_unlock(&g_hook_lock); return TRUE; }
    if (!g_started) {
        Display *d = XOpenDisplay(NULL);
        pthread_t t;
        if (!d || pthread_create(&t, NULL, watch, d) != 0) {
            if (d) XCloseDisplay(d);
            pthread_mutex_unlock(&g_hook_lock);
            return FALSE;
        }
        pthread_detach(t);
        g_started = 1;
    }
    if (g_nhooks == g_caphooks) {
        g_caphooks = g_caphooks ? 2 * g_caphooks : 4;
        g_hooks = realloc(g_hooks, sizeof *g_hooks * (size_t)g_caphooks);
    }
    g_hooks[g_nhooks++] = hwnd;
    pthread_mutex_unlock(&g_hook_lock);
    return TRUE;
}

API BOOL DeregisterShellHookWindow(HWND hwnd)
{
    BOOL found = FALSE;
    pthread_mutex_lock(&g_hook_lock);
    for (int i = 0; i < g_nhooks; i++)
        if (g_hooks[i] == hwnd) { g_hooks[i] = g_hooks[--g_nhooks]; found = TRUE; break; }
    pthread_mutex_unlock(&g_hook_lock);
    return found;
}
