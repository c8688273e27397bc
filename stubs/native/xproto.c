/*
 * Stand-in for the Windows API DLLs (see ftwin32.h): the X extension requests the library sends
 * itself, so that it needs nothing but libX11: X-Resource (the process id owning a window), XTEST
 * (synthetic keyboard and mouse input) and XInput 2 (the presses of keys and mouse buttons).
 */
#define _GNU_SOURCE
#include <X11/Xlibint.h>
#include <stdint.h>
#define API __attribute__((visibility("default")))
#include <X11/extensions/XResproto.h>
#include <X11/extensions/xtestproto.h>
#include <X11/extensions/XI2proto.h>
#include <stdlib.h>
#include <string.h>

static int query_major(Display *dpy, const char *name, int *cache)
{
    if (*cache == -2) {
        int major, ev, err;
        *cache = XQueryExtension(dpy, name, &major, &ev, &err) ? major : -1;
    }
    return *cache;
}

/* Process id of the client that created window w (0 when unknown). Lock held by the caller. */
uint32_t ft_xres_pid(Display *dpy, Window w)
{
    static int major = -2;
    if (query_major(dpy, "X-Resource", &major) < 0) return 0;

    xXResQueryClientIdsReq *req;
    xXResQueryClientIdsReply rep;
    xXResClientIdSpec spec;
    uint32_t pid = 0;

    LockDisplay(dpy);
    GetReq(XResQueryClientIds, req);
    req->reqType = (CARD8)major;
    req->XResReqType = X_XResQueryClientIds;
    req->numSpecs = 1;
    req->length += sz_xXResClientIdSpec >> 2;
    spec.client = (CARD32)w;
    spec.mask = X_XResLocalClientPIDMask;
    Data(dpy, (char *)&spec, sz_xXResClientIdSpec);
    if (_XReply(dpy, (xReply *)&rep, 0, xFalse)) {
        long bytes = (long)rep.length << 2;
        if (bytes > 0) {
            unsigned char *buf = malloc(bytes), *p = buf;
            _XRead(dpy, (char *)buf, bytes);
            for (CARD32 i = 0; i < rep.numIds && p + 12 <= buf + bytes; i++) {
                CARD32 mask, len;
                memcpy(&mask, p + 4, 4);
                memcpy(&len, p + 8, 4);
                if ((mask & X_XResLocalClientPIDMask) && len == 4 && p + 16 <= buf + bytes)
                    memcpy(&pid, p + 12, 4);
                p += 12 + ((len + 3) & ~3u);
            }
            free(buf);
        }
    }
    UnlockDisplay(dpy);
    SyncHandle();
    return pid;
}

/* One XTEST fake event: KeyPress/KeyRelease (detail = keycode), ButtonPress/ButtonRelease
   (detail = button) or MotionNotify (x, y absolute on the root window). Lock held by the caller. */
int ft_xtest_fake(Display *dpy, int type, int detail, int x, int y)
{
    static int major = -2;
    if (query_major(dpy, "XTEST", &major) < 0) return 0;

    xXTestFakeInputReq *req;
    LockDisplay(dpy);
    GetReq(XTestFakeInput, req);
    req->reqType = (CARD8)major;
    req->xtReqType = X_XTestFakeInput;
    req->type = (BYTE)type;
    req->detail = (BYTE)detail;
    req->time = CurrentTime;
    req->root = (type == MotionNotify) ? DefaultRootWindow(dpy) : None;
    req->rootX = (INT16)x;
    req->rootY = (INT16)y;
    req->deviceid = 0;
    UnlockDisplay(dpy);
    SyncHandle();
    return 1;
}

/* XInput 2 raw events: every press of a mouse button or key, whichever window it goes to. The
   events reach the display's event queue (XNextEvent); each press calls on_press (button number,
   or 0 and the keycode) from there. 0 when the server has no XInput 2. */
static int xi_major = -1;
static void (*xi_on_press)(int button, unsigned keycode);

static Bool xi_wire_to_cookie(Display *dpy, XGenericEventCookie *cookie, xEvent *ev)
{
    const xXIRawEvent *raw = (const xXIRawEvent *)ev;
    (void)dpy;
    cookie->type = GenericEvent;
    cookie->extension = xi_major;
    cookie->evtype = raw->evtype;
    cookie->data = NULL;
    if (raw->evtype == XI_RawButtonPress) xi_on_press((int)raw->detail, 0);
    else if (raw->evtype == XI_RawKeyPress) xi_on_press(0, raw->detail);
    return True;
}

int ft_xi_watch_presses(Display *dpy, void (*on_press)(int button, unsigned keycode))
{
    int ev, err;
    if (!XQueryExtension(dpy, "XInputExtension", &xi_major, &ev, &err)) return 0;
    xi_on_press = on_press;
    XESetWireToEventCookie(dpy, xi_major, xi_wire_to_cookie);

    xXIQueryVersionReq *ver;
    xXIQueryVersionReply rep;
    xXISelectEventsReq *sel;
    xXIEventMask mask = { XIAllMasterDevices, 1 };
    unsigned char bits[4] = { 0 };
    int ok;
    LockDisplay(dpy);
    GetReq(XIQueryVersion, ver);            /* XI 2 requests need the version asked first */
    ver->reqType = (CARD8)xi_major;
    ver->ReqType = X_XIQueryVersion;
    ver->major_version = 2;
    ver->minor_version = 0;
    ok = _XReply(dpy, (xReply *)&rep, 0, xTrue) && rep.major_version >= 2;
    if (ok) {
        GetReq(XISelectEvents, sel);
        sel->reqType = (CARD8)xi_major;
        sel->ReqType = X_XISelectEvents;
        sel->win = DefaultRootWindow(dpy);
        sel->num_masks = 1;
        sel->length += (sizeof mask + sizeof bits) >> 2;
        bits[XI_RawButtonPress >> 3] |= 1 << (XI_RawButtonPress & 7);
        bits[XI_RawKeyPress >> 3] |= 1 << (XI_RawKeyPress & 7);
        Data(dpy, (char *)&mask, sizeof mask);
        Data(dpy, (char *)bits, sizeof bits);
    }
    UnlockDisplay(dpy);
    SyncHandle();
    XSync(dpy, False);
    return ok;
}
