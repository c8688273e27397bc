/*
 * Stand-in for the Windows API DLLs (see ftwin32.h): the two X extension requests the library
 * sends itself, so that it needs nothing but libX11: X-Resource (the process id owning a window)
 * and XTEST (synthetic keyboard and mouse input).
 */
#define _GNU_SOURCE
#include <X11/Xlibint.h>
#include <stdint.h>
#define API __attribute__((visibility("default")))
#include <X11/extensions/XResproto.h>
#include <X11/extensions/xtestproto.h>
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
