/*
 * Stand-in for the Acrobat program (acrobat, the host program the PDF part starts to open a file):
 * "acrobat FILE" shows the file's document window on the X display as Acrobat does, a top-level
 * window of class AcrobatSDIWindow titled "<name> - Adobe Acrobat" holding the page view (class
 * AVPageView, below the toolbar), and stays until the window is closed. It draws nothing: the
 * document itself is read by the automation stand-in (Acrobat.dll), which finds the file of a page
 * view in the view's window text. Built by make (stubs/native/Makefile) beside libftwin32.so.
 */
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <limits.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

/* As Acrobat.AcroAVDoc lays out its page view: a 1024 x 768 frame, the view below a 96-pixel toolbar. */
enum { FRAME_W = 1024, FRAME_H = 768, TOOLBAR_H = 96, MARGIN = 8 };

static Window make_window(Display *d, Window parent, int x, int y, int w, int h, const char *cls, const char *name)
{
    Window win = XCreateSimpleWindow(d, parent, x, y, w, h, 0, 0, WhitePixel(d, DefaultScreen(d)));
    XClassHint hint = { (char *)cls, (char *)cls };
    XSetClassHint(d, win, &hint);
    XStoreName(d, win, name);
    return win;
}

int main(int argc, char **argv)
{
    char path[PATH_MAX], title[PATH_MAX + 32];
    if (argc < 2 || !realpath(argv[1], path)) {
        fprintf(stderr, "acrobat: cannot open %s\n", argc < 2 ? "(no file)" : argv[1]);
        return 1;
    }
    Display *d = XOpenDisplay(NULL);
    if (!d) {
        fprintf(stderr, "acrobat: no display\n");
        return 1;
    }
    const char *name = strrchr(path, '/') ? strrchr(path, '/') + 1 : path;
    snprintf(title, sizeof title, "%s - Adobe Acrobat", name);
    int cascade = 24 * (getpid() % 10);
    Window frame = make_window(d, DefaultRootWindow(d), cascade, cascade, FRAME_W, FRAME_H, "AcrobatSDIWindow", title);
    Window view = make_window(d, frame, MARGIN, TOOLBAR_H, FRAME_W - 2 * MARGIN, FRAME_H - TOOLBAR_H - MARGIN, "AVPageView", path);
    Atom del = XInternAtom(d, "WM_DELETE_WINDOW", False);
    XSetWMProtocols(d, frame, &del, 1);
    XSelectInput(d, frame, StructureNotifyMask);
    XMapWindow(d, view);
    XMapWindow(d, frame);
    for (;;) {
        XEvent e;
        XNextEvent(d, &e);
        if (e.type == DestroyNotify && e.xdestroywindow.window == frame) break;
        if (e.type == ClientMessage && (Atom)e.xclient.data.l[0] == del) break;
    }
    XCloseDisplay(d);
    return 0;
}
