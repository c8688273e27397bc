/*
 * Stand-in for a terminal emulator's HLLAPI library (whlapi32.dll, ehlapi32.dll, pcshll32.dll, ...),
 * a device. A plain stand-in: presentation spaces (sessions A..Z) of rows x columns of text with a
 * cursor, an operator information area and a window, answering the HLLAPI functions the parts call
 * with the standard return codes. No host is behind it: keys act on the screen locally.
 *
 * Sessions: for each letter L, the file L.txt in the folder named by the environment variable
 * HLLAPI_SCREENS (else the folder hllapi_sessions beside this library) is a session whose screen
 * starts with the file's lines (at least 24 x 80). Without any such file there is one blank
 * session A of 24 x 80. Screens live as long as the process (the library stays loaded).
 *
 * Entry points: hllapi and WinHLLAPI (function number, data, length, return code; all by
 * reference) and WinHLLAPIStartup. Functions: 1 connect PS, 2 disconnect PS, 3 send key,
 * 7 query cursor location, 8 copy PS to string, 9 set session parameters, 10 query sessions,
 * 13 copy OIA, 21 reset system, 22 query session status, 40 set cursor, 101/102 connect/
 * disconnect window services, 103 query window coordinates. Any other number answers 301.
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <dlfcn.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define EXPORT __attribute__((visibility("default")))

enum { RC_OK = 0, RC_NOT_CONNECTED = 1, RC_PARAMETER = 2, RC_POSITION = 7, RC_INVALID_FUNCTION = 301,
       RC_VERSION_NOT_SUPPORTED = 0xF004 };

typedef struct {
    int exists;
    int rows, cols;
    char *ps;            /* rows * cols characters */
    int cursor;          /* 0-based position */
    int insert;          /* insert mode */
    int windowServices;  /* connected for window services */
} session_t;

static session_t sessions[26];
static int connected = -1;          /* index of the connected session, -1 for none */
static char escChar = '@';
static int loaded = 0;
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;

/* ---- set-up ------------------------------------------------------------------------------ */

static void new_session(int i, int rows, int cols)
{
    session_t *s = &sessions[i];
    s->exists = 1;
    s->rows = rows;
    s->cols = cols;
    s->ps = malloc((size_t)rows * cols);
    memset(s->ps, ' ', (size_t)rows * cols);
}

/* Reads dir/L.txt into session L; 0 when there is no such file. */
static int load_session(const char *dir, int i)
{
    char path[4200], line[1024];
    snprintf(path, sizeof path, "%s/%c.txt", dir, 'A' + i);
    FILE *f = fopen(path, "r");
    if (!f) return 0;
    int rows = 0, cols = 0;
    while (fgets(line, sizeof line, f)) {
        int n = (int)strcspn(line, "\r\n");
        if (n > cols) cols = n;
        rows++;
    }
    new_session(i, rows > 24 ? rows : 24, cols > 80 ? cols : 80);
    rewind(f);
    for (int r = 0; fgets(line, sizeof line, f); r++) {
        int n = (int)strcspn(line, "\r\n");
        memcpy(sessions[i].ps + (size_t)r * sessions[i].cols, line, (size_t)n);
    }
    fclose(f);
    return 1;
}

static void load(void)
{
    char dir[4096];
    Dl_info info;
    if (loaded) return;
    loaded = 1;
    /* The screens belong to the emulator, not to the caller: keep them when the caller frees us. */
    if (dladdr((void *)load, &info) && info.dli_fname) {
        dlopen(info.dli_fname, RTLD_NOW | RTLD_NOLOAD | RTLD_NODELETE);
        snprintf(dir, sizeof dir, "%s", info.dli_fname);
        char *slash = strrchr(dir, '/');
        snprintf(slash ? slash + 1 : dir, sizeof dir - (slash ? (size_t)(slash + 1 - dir) : 0), "hllapi_sessions");
    } else {
        snprintf(dir, sizeof dir, "hllapi_sessions");
    }
    if (getenv("HLLAPI_SCREENS")) snprintf(dir, sizeof dir, "%s", getenv("HLLAPI_SCREENS"));
    int any = 0;
    for (int i = 0; i < 26; i++) any |= load_session(dir, i);
    if (!any) new_session(0, 24, 80);
}

/* The session a short name names; a blank or empty name means the connected one. -1 for none. */
static int session_of(const unsigned char *data)
{
    int c = data ? data[0] : 0;
    if (c == 0 || c == ' ') return connected;
    c = toupper(c);
    if (c < 'A' || c > 'Z' || !sessions[c - 'A'].exists) return -1;
    return c - 'A';
}

static void put16(unsigned char *p, unsigned v) { p[0] = v & 0xFF; p[1] = (v >> 8) & 0xFF; }
static void put32(unsigned char *p, unsigned v) { put16(p, v & 0xFFFF); put16(p + 2, v >> 16); }

static void long_name(int i, unsigned char *p) { memcpy(p, "Session", 7); p[7] = (unsigned char)('A' + i); }

/* Where session i's window stands on the screen: the windows cascade by session. */
static void session_window(int i, unsigned *left, unsigned *top, unsigned *right, unsigned *bottom)
{
    *left = *top = 40 + 30 * (unsigned)i;
    *right = *left + 9 * (unsigned)sessions[i].cols + 16;
    *bottom = *top + 18 * (unsigned)sessions[i].rows + 80;
}

/* ---- keys -------------------------------------------------------------------------------- */

static void row_shift_right(session_t *s)
{
    int end = (s->cursor / s->cols + 1) * s->cols - 1;
    memmove(s->ps + s->cursor + 1, s->ps + s->cursor, (size_t)(end - s->cursor));
}

static void type_char(session_t *s, char c)
{
    if (s->insert) row_shift_right(s);
    s->ps[s->cursor] = c;
    s->cursor = (s->cursor + 1) % (s->rows * s->cols);
}

/* Length of the key at k (a character, an escape mnemonic, or a 0xFF key code); 0 when invalid. */
static int key_length(const unsigned char *k, int left)
{
    if (k[0] == 0xFF) return left >= 2 ? 2 : 0;
    if (k[0] != (unsigned char)escChar) return 1;
    if (left < 2) return 0;
    if (k[1] == (unsigned char)escChar) return 2;
    if (k[1] == 'A' || k[1] == 'S' || k[1] == 'M')            /* alt, shift, 5250 combinations */
        return left >= 4 && k[2] == (unsigned char)escChar ? 4 : 0;
    return strchr("BCDEFHIJLNPQRTUVWXZ0123456789abcdefghijklmnopqrstuvwxyz<q$", k[1]) && k[1] ? 2 : 0;
}

static void do_key(session_t *s, const unsigned char *k, int n)
{
    int size = s->rows * s->cols, col = s->cursor % s->cols, rowStart = s->cursor - col;
    if (n == 1) {
        switch (k[0]) {
        case 8: s->cursor = (s->cursor + size - 1) % size; s->ps[s->cursor] = ' '; return;
        case 9: goto tab;
        case 10: case 13: goto newline;
        default: if (k[0] >= 0x20) type_char(s, (char)k[0]); return;
        }
    }
    if (n != 2 || k[0] == 0xFF) return;                       /* combinations and key codes: no local effect */
    if (k[1] == (unsigned char)escChar) { type_char(s, escChar); return; }
    switch (k[1]) {
    case 'B': s->cursor = col == 0 ? (s->cursor + size - s->cols) % size + (s->cols - 1) / 8 * 8 : rowStart + (col - 1) / 8 * 8; return;
    case 'C': memset(s->ps, ' ', (size_t)size); s->cursor = 0; return;
    case 'D': memmove(s->ps + s->cursor, s->ps + s->cursor + 1, (size_t)(s->cols - col - 1)); s->ps[rowStart + s->cols - 1] = ' '; return;
    case 'E': case 'N':
    newline: s->cursor = (rowStart + s->cols) % size; return;
    case 'F': memset(s->ps + s->cursor, ' ', (size_t)(s->cols - col)); return;
    case 'I': s->insert = !s->insert; return;
    case 'L': s->cursor = (s->cursor + size - 1) % size; return;
    case 'Z': s->cursor = (s->cursor + 1) % size; return;
    case 'U': s->cursor = (s->cursor + size - s->cols) % size; return;
    case 'V': s->cursor = (s->cursor + s->cols) % size; return;
    case 'T':
    tab: s->cursor = (col / 8 + 1) * 8 < s->cols ? rowStart + (col / 8 + 1) * 8 : (rowStart + s->cols) % size; return;
    case '0': s->cursor = 0; return;
    case '<': s->cursor = (s->cursor + size - 1) % size; s->ps[s->cursor] = ' '; return;
    case 'q': { int end = s->cols; while (end > 0 && s->ps[rowStart + end - 1] == ' ') end--;
                s->cursor = rowStart + (end < s->cols ? end : s->cols - 1); return; }
    case 'R': s->insert = 0; return;
    default: return;                                          /* attention identifier keys: no host to answer */
    }
}

/* ---- functions --------------------------------------------------------------------------- */

static const char *known_parameters[] = {
    "STRLEN", "STREOT", "SRCHALL", "SRCHFROM", "SRCHFRWD", "SRCHBKWD", "NOATTRB", "ATTRB", "FPAUSE", "IPAUSE",
    "QUIET", "NOQUIET", "TWAIT", "LWAIT", "NWAIT", "AUTORESET", "NORESET", "TRON", "TROFF", "EAB", "NOEAB",
    "XLATE", "NOXLATE", "CONLOG", "CONPHYS", "NEWRET", "OLDRET", "CFGSIZE", "NOCFGSIZE", "DISCONLOG",
    "NODISCONLOG", "NEWOIA", "OLDOIA", "NOKEY", "KEY$", "WRITE_SUPER", "WRITE_WSS", "WRITE_NONE", 0 };

static unsigned set_parameters(const unsigned char *data, unsigned len, unsigned *valid)
{
    char buf[1024], *save = 0;
    unsigned rc = RC_OK;
    *valid = 0;
    if (!data || len == 0 || len >= sizeof buf) return RC_PARAMETER;
    memcpy(buf, data, len);
    buf[len] = 0;
    for (char *t = strtok_r(buf, ", ", &save); t; t = strtok_r(0, ", ", &save)) {
        int ok = 0;
        if (!strncasecmp(t, "ESC=", 4) && t[4] && !t[5]) { escChar = t[4]; ok = 1; }
        else if (!strncasecmp(t, "EOT=", 4) || !strncasecmp(t, "TIMEOUT=", 8)) ok = 1;
        else for (int i = 0; known_parameters[i]; i++) if (!strcasecmp(t, known_parameters[i])) ok = 1;
        if (ok) (*valid)++; else rc = RC_PARAMETER;
    }
    return rc;
}

static unsigned call(unsigned func, unsigned char *data, unsigned *len, unsigned rcIn)
{
    int i;
    session_t *s = connected >= 0 ? &sessions[connected] : 0;
    switch (func) {
    case 1:                                                   /* connect presentation space */
        if ((i = session_of(data)) < 0 || !data || !data[0] || data[0] == ' ') return RC_NOT_CONNECTED;
        connected = i;
        return RC_OK;
    case 2:                                                   /* disconnect presentation space */
        if (!s) return RC_NOT_CONNECTED;
        connected = -1;
        return RC_OK;
    case 3: {                                                 /* send key */
        if (!s) return RC_NOT_CONNECTED;
        if (!data || *len == 0 || *len > 255) return RC_PARAMETER;
        for (unsigned p = 0, n; p < *len; p += n)
            if (!(n = (unsigned)key_length(data + p, (int)(*len - p)))) return RC_PARAMETER;
        for (unsigned p = 0, n; p < *len; p += n) {
            n = (unsigned)key_length(data + p, (int)(*len - p));
            do_key(s, data + p, (int)n);
        }
        return RC_OK;
    }
    case 7:                                                   /* query cursor location */
        if (!s) return RC_NOT_CONNECTED;
        *len = (unsigned)s->cursor + 1;
        return RC_OK;
    case 8: {                                                 /* copy presentation space to string */
        if (!s) return RC_NOT_CONNECTED;
        unsigned size = (unsigned)(s->rows * s->cols);
        if (!data || *len == 0) return RC_PARAMETER;
        if (rcIn < 1 || rcIn > size) return RC_POSITION;
        if (rcIn - 1 + *len > size) return RC_PARAMETER;
        memcpy(data, s->ps + rcIn - 1, *len);
        return RC_OK;
    }
    case 9: {                                                 /* set session parameters */
        unsigned valid, rc = set_parameters(data, *len, &valid);
        *len = valid;
        return rc;
    }
    case 10: {                                                /* query sessions */
        unsigned entry = *len % 16 == 0 ? 16 : 12, count = 0, capacity = data ? *len / entry : 0;
        for (i = 0; i < 26; i++) if (sessions[i].exists) count++;
        if (count > capacity) { *len = count; return RC_PARAMETER; }
        unsigned char *e = data;
        for (i = 0; i < 26; i++) {
            if (!sessions[i].exists) continue;
            unsigned psSize = (unsigned)(sessions[i].rows * sessions[i].cols);
            memset(e, 0, entry);
            e[0] = (unsigned char)('A' + i);
            long_name(i, e + 1);
            e[9] = 'H';                                       /* a host session */
            if (entry == 16) put32(e + 10, psSize); else put16(e + 10, psSize);
            e += entry;
        }
        *len = count;
        return RC_OK;
    }
    case 13: {                                                /* copy operator information area */
        if (!s) return RC_NOT_CONNECTED;
        if (!data || *len < 103) return RC_PARAMETER;
        char image[128];
        memset(data, 0, 103);
        data[0] = 1;                                          /* OIA format byte */
        snprintf(image, sizeof image, "%-51s%c%-21s%02d/%03d ", "4A", s->insert ? '^' : ' ', "",
                 s->cursor / s->cols + 1, s->cursor % s->cols + 1);
        memcpy(data + 1, image, 80);                          /* bit groups (bytes 82-103) stay 0: ready, not inhibited */
        return RC_OK;
    }
    case 21:                                                  /* reset system */
        connected = -1;
        escChar = '@';
        for (i = 0; i < 26; i++) sessions[i].windowServices = 0;
        return RC_OK;
    case 22: {                                                /* query session status */
        if (!data) return RC_PARAMETER;
        if ((i = session_of(data)) < 0) return RC_NOT_CONNECTED;
        if (*len < 18) return RC_PARAMETER;
        int off = *len >= 20 ? 3 : 0;                         /* 20-byte layout: fields 3 bytes later */
        memset(data + 1, ' ', 8 + (size_t)off);
        long_name(i, data + 1);
        data[9 + off] = 'T';                                  /* IBM 3270 display */
        data[10 + off] = 0;                                   /* characteristics: no extended attributes */
        put16(data + 11 + off, (unsigned)sessions[i].rows);
        put16(data + 13 + off, (unsigned)sessions[i].cols);
        put16(data + 15 + off, 37);                           /* host code page 037 */
        if (!off) data[17] = 0;                               /* reserved */
        return RC_OK;
    }
    case 40: {                                                /* set cursor */
        if (!s) return RC_NOT_CONNECTED;
        if (rcIn < 1 || rcIn > (unsigned)(s->rows * s->cols)) return RC_POSITION;
        s->cursor = (int)rcIn - 1;
        return RC_OK;
    }
    case 101:                                                 /* connect window services */
        if ((i = session_of(data)) < 0) return RC_NOT_CONNECTED;
        sessions[i].windowServices = 1;
        return RC_OK;
    case 102:                                                 /* disconnect window services */
        if ((i = session_of(data)) < 0 || !sessions[i].windowServices) return RC_NOT_CONNECTED;
        sessions[i].windowServices = 0;
        return RC_OK;
    case 103: {                                               /* query window coordinates */
        if (!data) return RC_PARAMETER;
        if ((i = session_of(data)) < 0) return RC_NOT_CONNECTED;
        unsigned left, top, right, bottom;
        session_window(i, &left, &top, &right, &bottom);
        unsigned char *p = data + (*len == 17 ? 1 : 4);       /* 17-byte layout, else 20-byte with 3 reserved */
        put32(p, left); put32(p + 4, bottom); put32(p + 8, right); put32(p + 12, top);
        return RC_OK;
    }
    default:
        return RC_INVALID_FUNCTION;
    }
}

/* ---- entry points ------------------------------------------------------------------------ */

EXPORT int hllapi(uint32_t *func, unsigned char *data, uint32_t *len, uint32_t *rc)
{
    uint32_t dummy = 0;
    if (!len) len = &dummy;
    pthread_mutex_lock(&lock);
    load();
    *rc = call(*func, data, len, *rc);
    pthread_mutex_unlock(&lock);
    return 0;
}

EXPORT int WinHLLAPI(uint32_t *func, unsigned char *data, uint32_t *len, uint32_t *rc)
{
    return hllapi(func, data, len, rc);
}

/* Fills the WHLLAPIDATA block (version, description); version 1 and later are supported. */
EXPORT uint32_t WinHLLAPIStartup(int16_t version, unsigned char *data)
{
    if (version < 1) return RC_VERSION_NOT_SUPPORTED;
    if (data) {
        memset(data, 0, 130);
        put16(data, 1);
        snprintf((char *)data + 2, 128, "HLLAPI stand-in presentation space");
    }
    pthread_mutex_lock(&lock);
    load();
    pthread_mutex_unlock(&lock);
    return RC_OK;
}

#ifdef HLLAPI_EMULATOR
/* ---- the emulator program ------------------------------------------------------------------ */
/*
 * Built with HLLAPI_EMULATOR, this file is also the terminal emulator itself, a host program:
 * a plain stand-in that shows each session of the same screen files in a window of its own,
 * where the HLLAPI functions say the session's window stands (function 103), its rows and columns
 * filling the window as a grid of cells, one character each. The windows carry
 * the classes of the emulator definition the build names it after (Rumba 3270: a "WdEngineWindow"
 * frame holding an "AfxOleControl42" display), and the program sits beside its HLLAPI library
 * (ehlapi32.DLL), so the emulator detection finds it. It draws the screen as its files give it
 * (each process holds its own screens) and ends when its standard input closes.
 */
#include <X11/Xatom.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <poll.h>
#include <unistd.h>

int main(void)
{
    Display *d = XOpenDisplay(NULL);
    if (!d) { fprintf(stderr, "no display\n"); return 1; }
    load();
    long pid = getpid();
    Window views[26] = {0};
    int screen = DefaultScreen(d);
    unsigned long black = BlackPixel(d, screen), white = WhitePixel(d, screen);
    for (int i = 0; i < 26; i++) {
        if (!sessions[i].exists) continue;
        unsigned left, top, right, bottom;
        char title[32];
        session_window(i, &left, &top, &right, &bottom);
        Window frame = XCreateSimpleWindow(d, RootWindow(d, screen), (int)left, (int)top, right - left, bottom - top, 0, black, white);
        XClassHint frameClass = { "emulator", "WdEngineWindow" }, viewClass = { "emulator", "AfxOleControl42" };
        XSetClassHint(d, frame, &frameClass);
        snprintf(title, sizeof title, "Session %c", 'A' + i);
        XStoreName(d, frame, title);
        XChangeProperty(d, frame, XInternAtom(d, "_NET_WM_PID", False), XA_CARDINAL, 32, PropModeReplace, (unsigned char *)&pid, 1);
        views[i] = XCreateSimpleWindow(d, frame, 0, 0, right - left, bottom - top, 0, white, black);
        XSetClassHint(d, views[i], &viewClass);
        XSelectInput(d, views[i], ExposureMask);
        XMapWindow(d, views[i]);
        XMapWindow(d, frame);
    }
    XFlush(d);
    printf("ready\n");
    fflush(stdout);

    GC gc = XCreateGC(d, RootWindow(d, screen), 0, NULL);
    XSetForeground(d, gc, white);
    struct pollfd fds[2] = { { ConnectionNumber(d), POLLIN, 0 }, { 0, POLLIN, 0 } };
    for (;;) {
        while (XPending(d)) {
            XEvent e;
            XNextEvent(d, &e);
            if (e.type != Expose || e.xexpose.count) continue;
            for (int i = 0; i < 26; i++) {
                if (views[i] != e.xexpose.window) continue;
                unsigned left, top, right, bottom;
                session_window(i, &left, &top, &right, &bottom);
                int w = (int)(right - left), h = (int)(bottom - top), rows = sessions[i].rows, cols = sessions[i].cols;
                for (int r = 0; r < rows; r++)
                    for (int c = 0; c < cols; c++)
                        XDrawString(d, views[i], gc, c * w / cols + 1, (r + 1) * h / rows - 4, sessions[i].ps + (size_t)r * cols + c, 1);
            }
        }
        if (poll(fds, 2, -1) < 0) break;
        if (fds[1].revents) {
            char buf[64];
            if (read(0, buf, sizeof buf) <= 0) break;
        }
    }
    XCloseDisplay(d);
    return 0;
}
#endif
