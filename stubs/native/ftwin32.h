/*
 * Stand-in for the Windows API DLLs (user32, gdi32, kernel32, advapi32, oleacc, oleaut32, shell32,
 * mpr, uxtheme) under Mono: libftwin32.so. The program's P/Invoke declarations stay as on Windows;
 * the dllmap in ftwin32.dll.config (copied beside every assembly as <Assembly>.config) sends those
 * DLL names here. Only the entry points the program calls are present.
 *
 * Windows are the X11 display's windows ($DISPLAY): a window handle is an X window id, its class is
 * WM_CLASS (res_class), its text the window name. A Mono WinForms control is two X windows (an outer
 * "whole" window holding the title, and its only child, the "client" window, which is
 * Control.Handle); the pair is presented as one window whose handle is the client window.
 *
 * Common declarations of the source files of the library.
 */
#ifndef FTWIN32_H
#define FTWIN32_H

#define _GNU_SOURCE
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <X11/Xatom.h>
#include <stdint.h>
#include <stddef.h>

#define API __attribute__((visibility("default")))

typedef int32_t BOOL;
typedef uint32_t UINT;
typedef uint32_t DWORD;
typedef int32_t LONG;
typedef uint16_t WORD;
typedef uint16_t WCHAR;
typedef uint8_t BYTE;
typedef uintptr_t HWND;
typedef uintptr_t HANDLE;
typedef uintptr_t WPARAM;
typedef intptr_t LPARAM;
typedef intptr_t LRESULT;
typedef uint32_t COLORREF;
typedef int32_t HRESULT;

typedef struct { LONG left, top, right, bottom; } RECT;
typedef struct { LONG x, y; } POINT;

#define TRUE 1
#define FALSE 0

/* Windows error codes set for GetLastError / Marshal.GetLastWin32Error */
#define ERROR_SUCCESS 0
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_ACCESS_DENIED 5
#define ERROR_INVALID_HANDLE 6
#define ERROR_NOT_ENOUGH_MEMORY 8
#define ERROR_INVALID_PARAMETER 87
#define ERROR_INSUFFICIENT_BUFFER 122
#define ERROR_MOD_NOT_FOUND 126
#define ERROR_PROC_NOT_FOUND 127
#define ERROR_NOT_ALL_ASSIGNED 1300
#define ERROR_NO_SUCH_PRIVILEGE 1313
#define ERROR_PRIVILEGE_NOT_HELD 1314
#define ERROR_INVALID_WINDOW_HANDLE 1400
#define ERROR_NOT_CONNECTED 2250

/* ---- common.c ---- */
void ft_set_error(DWORD code);
DWORD ft_get_error(void);

/* X display of the library, opened on first use; every X call happens between ft_lock and
   ft_unlock (one lock, an error handler that records X errors of this display). */
Display *ft_lock(void);
void ft_unlock(void);
int ft_xerror(void);            /* X error code seen since ft_lock (0 = none) */
Window ft_root(void);
Atom ft_atom(const char *name);

Window ft_xw(HWND h);           /* handle -> X window (X ids fit in 32 bits) */
int ft_valid(Window w);
int ft_has_prop(Window w, Atom a);
Window ft_frame(Window h);      /* the window holding title/class/geometry of handle h */
Window ft_canon(Window w);      /* X window -> handle (a Mono whole window -> its client) */
Window ft_toplevel_of(Window h);/* top-level handle containing h */
int ft_root_rect(Window w, RECT *r);   /* w's rectangle in root coordinates */
char *ft_get_name(Window h);    /* malloc'd UTF-8 text of handle h ("" if none) */

/* UTF-8 <-> UTF-16 */
char *ft_w2u(const WCHAR *w);                 /* malloc'd; NULL for NULL */
int ft_u2w(const char *s, WCHAR *out, int cap);/* writes at most cap-1 units + 0; returns units written */
int ft_wlen_of_utf8(const char *s);           /* UTF-16 length of a UTF-8 string */
int ft_copy_a(const char *s, char *buf, int cap); /* copies at most cap-1 bytes + 0; returns bytes */

/* path from the program (Windows style accepted) -> local path; malloc'd */
char *ft_local_path(const char *p);

/* ---- xproto.c (lock held) ---- */
uint32_t ft_xres_pid(Display *dpy, Window w);
int ft_xtest_fake(Display *dpy, int type, int detail, int x, int y);
int ft_xi_watch_presses(Display *dpy, void (*on_press)(int button, unsigned keycode)); /* own display, no lock */

/* ---- user32.c, used by other files ---- */
unsigned ft_vk_to_keysym(unsigned vk);
int ft_screen_w(void);
int ft_screen_h(void);

#endif
