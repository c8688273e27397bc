/*
 * Stand-in for the Windows API DLLs (see ftwin32.h): kernel32 (libraries, INI files, locale,
 * drives, messages), advapi32 (user name, token and privileges), shell32 (known folders), oleacc,
 * oleaut32, mpr and uxtheme — the entry points the program calls, on this host's terms.
 */
#include "ftwin32.h"
#include <ctype.h>
#include <dlfcn.h>
#include <errno.h>
#include <langinfo.h>
#include <locale.h>
#include <libgen.h>
#include <pwd.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sys/statfs.h>
#include <time.h>
#include <unistd.h>

#define E_FAIL ((HRESULT)0x80004005)
#define E_INVALIDARG ((HRESULT)0x80070057)
#define S_OK 0

/* ---- libraries ------------------------------------------------------------------------------------ */

static void *self_handle(char *dir, size_t dirsize)
{
    Dl_info info;
    if (!dladdr((void *)self_handle, &info) || !info.dli_fname) return NULL;
    if (dir) {
        char *copy = strdup(info.dli_fname);
        snprintf(dir, dirsize, "%s", dirname(copy));
        free(copy);
    }
    return dlopen(info.dli_fname, RTLD_NOW | RTLD_NOLOAD);
}

static int name_in(const char *base, const char *const *names)
{
    for (int i = 0; names[i]; i++) if (strcasecmp(base, names[i]) == 0) return 1;
    return 0;
}

/* A real shared library at the path is loaded as it is. Otherwise the Windows system DLLs are this
   library, and the terminal emulators' HLLAPI DLLs are libhllapi.so beside it. */
static HANDLE load_library(const char *name)
{
    static const char *const system_dlls[] = { "kernel32", "user32", "gdi32", "advapi32", "oleacc", "oleaut32",
        "shell32", "mpr", "uxtheme", "ftstarthk", NULL };
    static const char *const hllapi_dlls[] = { "whlapi32", "ehlapi32", "pcshll32", "thllw3", "whllap32", "whllapi", NULL };
    if (!name || !*name) { ft_set_error(ERROR_INVALID_PARAMETER); return 0; }

    char *path = ft_local_path(name);
    void *h = NULL;
    struct stat st;
    if (strchr(path, '/') && stat(path, &st) == 0) h = dlopen(path, RTLD_NOW | RTLD_LOCAL);

    if (!h) {
        char *slash = strrchr(path, '/');
        char base[256];
        snprintf(base, sizeof base, "%s", slash ? slash + 1 : path);
        char *dot = strrchr(base, '.');
        if (dot && strcasecmp(dot, ".dll") == 0) *dot = 0;
        char dir[4096];
        void *self = self_handle(dir, sizeof dir);
        if (name_in(base, system_dlls)) h = self;
        else {
            if (self) dlclose(self);
            if (name_in(base, hllapi_dlls)) {
                char lib[4200];
                snprintf(lib, sizeof lib, "%s/libhllapi.so", dir);
                h = dlopen(lib, RTLD_NOW | RTLD_LOCAL);
            }
        }
    }
    free(path);
    if (!h) { ft_set_error(ERROR_MOD_NOT_FOUND); return 0; }
    ft_set_error(ERROR_SUCCESS);
    return (HANDLE)h;
}

API HANDLE LoadLibraryA(const char *name) { return load_library(name); }
API HANDLE LoadLibraryW(const WCHAR *name) { char *s = ft_w2u(name); HANDLE h = load_library(s); free(s); return h; }
API HANDLE LoadLibraryExA(const char *name, HANDLE file, DWORD flags) { (void)file; (void)flags; return LoadLibraryA(name); }
API HANDLE LoadLibraryExW(const WCHAR *name, HANDLE file, DWORD flags) { (void)file; (void)flags; return LoadLibraryW(name); }

API void *GetProcAddress(HANDLE h, const char *name)
{
    if (!h || (uintptr_t)name < 0x10000) { ft_set_error(ERROR_PROC_NOT_FOUND); return NULL; }
    void *p = dlsym((void *)h, name);
    ft_set_error(p ? ERROR_SUCCESS : ERROR_PROC_NOT_FOUND);
    return p;
}

API BOOL FreeLibrary(HANDLE h)
{
    if (!h) { ft_set_error(ERROR_INVALID_HANDLE); return FALSE; }
    return dlclose((void *)h) == 0;
}

API HANDLE GetCurrentProcess(void) { return (HANDLE)-1; }

/* This process is a native process of the host, never a 32-bit one under WOW64. */
API BOOL IsWow64Process(HANDLE h, BOOL *wow64) { (void)h; if (wow64) *wow64 = FALSE; return TRUE; }

API void Sleep(DWORD ms) { usleep((useconds_t)ms * 1000); }

/* ---- directories, drives, locale ------------------------------------------------------------------- */

/* The folder Windows keeps its own files in: $WINDIR when set, else the file system root. */
static const char *windows_dir(void)
{
    const char *w = getenv("WINDIR");
    return (w && *w) ? w : "/";
}

API UINT GetWindowsDirectoryA(char *buf, UINT size)
{
    const char *w = windows_dir();
    UINT n = (UINT)strlen(w);
    if (!buf || size <= n) return n + 1;
    memcpy(buf, w, n + 1);
    return n;
}

API UINT GetWindowsDirectoryW(WCHAR *buf, UINT size)
{
    const char *w = windows_dir();
    UINT n = (UINT)ft_wlen_of_utf8(w);
    if (!buf || size <= n) return n + 1;
    return (UINT)ft_u2w(w, buf, (int)size);
}

static UINT drive_type(const char *root)
{
    if (!root) root = "/";
    char *p = ft_local_path(root);
    if (!*p) { free(p); p = strdup("/"); }
    struct statfs fs;
    UINT t;
    if (statfs(p, &fs) != 0) t = 1;                                       /* DRIVE_NO_ROOT_DIR */
    else switch ((unsigned long)fs.f_type) {
        case 0x6969: case 0xFF534D42: case 0x517B: case 0xFE534D42: case 0x65735546: t = 4; break; /* NFS, CIFS, SMB, SMB2, FUSE: DRIVE_REMOTE */
        case 0x01021994: case 0x858458F6: t = 6; break;                     /* tmpfs, ramfs: DRIVE_RAMDISK */
        case 0x9660: t = 5; break;                                          /* iso9660: DRIVE_CDROM */
        default: t = 3; break;                                              /* DRIVE_FIXED */
    }
    free(p);
    return t;
}

API UINT GetDriveTypeA(const char *root) { return drive_type(root); }
API UINT GetDriveTypeW(const WCHAR *root) { char *s = ft_w2u(root); UINT t = drive_type(s); free(s); return t; }

static locale_t user_locale(void)
{
    static locale_t loc;
    if (!loc) loc = newlocale(LC_ALL_MASK, "", (locale_t)0);
    if (!loc) loc = newlocale(LC_ALL_MASK, "C", (locale_t)0);
    return loc;
}

static const char *user_locale_name(void)
{
    const char *n = getenv("LC_ALL");
    if (!n || !*n) n = getenv("LC_NUMERIC");
    if (!n || !*n) n = getenv("LANG");
    return (n && *n) ? n : "C";
}

API DWORD GetUserDefaultLCID(void)
{
    static const struct { const char *prefix; DWORD lcid; } t[] = {
        {"en_GB", 0x0809}, {"en_AU", 0x0C09}, {"en_CA", 0x1009}, {"en", 0x0409}, {"de_AT", 0x0C07}, {"de_CH", 0x0807}, {"de", 0x0407},
        {"fr_CA", 0x0C0C}, {"fr_BE", 0x080C}, {"fr", 0x040C}, {"es_MX", 0x080A}, {"es", 0x0C0A}, {"it", 0x0410},
        {"nl", 0x0413}, {"pt_BR", 0x0416}, {"pt", 0x0816}, {"ja", 0x0411}, {"zh_TW", 0x0404}, {"zh", 0x0804},
        {"ko", 0x0412}, {"ru", 0x0419}, {"pl", 0x0415}, {"sv", 0x041D}, {"da", 0x0406}, {"fi", 0x040B}, {"nb", 0x0414} };
    const char *n = user_locale_name();
    for (size_t i = 0; i < sizeof t / sizeof t[0]; i++)
        if (strncmp(n, t[i].prefix, strlen(t[i].prefix)) == 0) return t[i].lcid;
    return 0x0409;
}

static int locale_info(DWORD type, char *out, size_t cap)
{
    locale_t loc = user_locale();
    const char *name = user_locale_name();
    char tmp[64];
    const char *v = NULL;
    switch (type & 0xFFFF) {
    case 0x0E: v = nl_langinfo_l(RADIXCHAR, loc); break;                                   /* LOCALE_SDECIMAL */
    case 0x0F: v = nl_langinfo_l(THOUSEP, loc); if (!*v) v = ","; break;                   /* LOCALE_STHOUSAND */
    case 0x0C: v = strcmp(nl_langinfo_l(RADIXCHAR, loc), ",") == 0 ? ";" : ","; break;   /* LOCALE_SLIST */
    case 0x1D: v = "/"; break;                                                              /* LOCALE_SDATE */
    case 0x1E: v = ":"; break;                                                              /* LOCALE_STIME */
    case 0x59:                                                                              /* LOCALE_SISO639LANGNAME */
        snprintf(tmp, sizeof tmp, "%.2s", strcmp(name, "C") && strncmp(name, "C.", 2) && strcmp(name, "POSIX") ? name : "en");
        v = tmp; break;
    case 0x5A:                                                                              /* LOCALE_SISO3166CTRYNAME */
        v = strchr(name, '_') ? (snprintf(tmp, sizeof tmp, "%.2s", strchr(name, '_') + 1), tmp) : "US"; break;
    default: return -1;
    }
    snprintf(out, cap, "%s", v);
    return 0;
}

API int GetLocaleInfoA(DWORD lcid, DWORD type, char *buf, int size)
{
    (void)lcid;
    char v[64];
    if (locale_info(type, v, sizeof v) != 0) { ft_set_error(1004); return 0; }
    int n = (int)strlen(v) + 1;
    if (size == 0) return n;
    if (!buf || size < n) { ft_set_error(ERROR_INSUFFICIENT_BUFFER); return 0; }
    memcpy(buf, v, n);
    return n;
}

API int GetLocaleInfoW(DWORD lcid, DWORD type, WCHAR *buf, int size)
{
    (void)lcid;
    char v[64];
    if (locale_info(type, v, sizeof v) != 0) { ft_set_error(1004); return 0; }
    int n = ft_wlen_of_utf8(v) + 1;
    if (size == 0) return n;
    if (!buf || size < n) { ft_set_error(ERROR_INSUFFICIENT_BUFFER); return 0; }
    ft_u2w(v, buf, size);
    return n;
}

/* ---- messages ---------------------------------------------------------------------------------- */

static const char *system_message(DWORD id)
{
    switch (id) {
    case 0: return "The operation completed successfully.";
    case 2: return "The system cannot find the file specified.";
    case 3: return "The system cannot find the path specified.";
    case 5: return "Access is denied.";
    case 6: return "The handle is invalid.";
    case 8: return "Not enough memory resources are available to process this command.";
    case 87: return "The parameter is incorrect.";
    case 122: return "The data area passed to a system call is too small.";
    case 126: return "The specified module could not be found.";
    case 127: return "The specified procedure could not be found.";
    case 1004: return "Invalid flags.";
    case 1300: return "Not all privileges or groups referenced are assigned to the caller.";
    case 1313: return "A specified privilege does not exist.";
    case 1314: return "A required privilege is not held by the client.";
    case 1400: return "Invalid window handle.";
    case 1409: return "Hot key is already registered.";
    case 1419: return "Hot key is not registered.";
    case 2250: return "This network connection does not exist.";
    default: return NULL;
    }
}

#define FORMAT_MESSAGE_ALLOCATE_BUFFER 0x100
#define FORMAT_MESSAGE_FROM_STRING 0x400
#define FORMAT_MESSAGE_FROM_SYSTEM 0x1000

static char *format_message(DWORD flags, const char *source, DWORD id)
{
    if (flags & FORMAT_MESSAGE_FROM_STRING) return source ? strdup(source) : NULL;
    const char *m = (flags & FORMAT_MESSAGE_FROM_SYSTEM) ? system_message(id) : NULL;
    if (!m) { ft_set_error(317); return NULL; }
    size_t n = strlen(m);
    char *s = malloc(n + 3);
    memcpy(s, m, n);
    memcpy(s + n, "\r\n", 3);
    return s;
}

API DWORD FormatMessageA(DWORD flags, const void *source, DWORD id, DWORD lang, char *buf, DWORD size, void *args)
{
    (void)lang; (void)args;
    char *s = format_message(flags, (const char *)source, id);
    if (!s || !buf) { free(s); return 0; }
    DWORD n = (DWORD)strlen(s);
    if (flags & FORMAT_MESSAGE_ALLOCATE_BUFFER) { *(char **)buf = s; return n; }
    if (size <= n) { free(s); ft_set_error(ERROR_INSUFFICIENT_BUFFER); return 0; }
    memcpy(buf, s, n + 1);
    free(s);
    return n;
}

API DWORD FormatMessageW(DWORD flags, const void *source, DWORD id, DWORD lang, WCHAR *buf, DWORD size, void *args)
{
    (void)lang; (void)args;
    char *src = (flags & FORMAT_MESSAGE_FROM_STRING) ? ft_w2u((const WCHAR *)source) : NULL;
    char *s = format_message(flags, src, id);
    free(src);
    if (!s || !buf) { free(s); return 0; }
    DWORD n = (DWORD)ft_wlen_of_utf8(s);
    if (flags & FORMAT_MESSAGE_ALLOCATE_BUFFER) {
        WCHAR *w = malloc((n + 1) * sizeof(WCHAR));
        ft_u2w(s, w, (int)n + 1);
        *(WCHAR **)buf = w;
    } else if (size <= n) { free(s); ft_set_error(ERROR_INSUFFICIENT_BUFFER); return 0; }
    else ft_u2w(s, buf, (int)size);
    free(s);
    return n;
}

/* ---- INI files ------------------------------------------------------------------------------------- */

typedef struct { char **line; int n, cap; int crlf; } inifile;

static void ini_add(inifile *f, int at, const char *s)
{
    if (f->n == f->cap) { f->cap = f->cap ? f->cap * 2 : 64; f->line = realloc(f->line, f->cap * sizeof(char *)); }
    memmove(&f->line[at + 1], &f->line[at], (f->n - at) * sizeof(char *));
    f->line[at] = strdup(s);
    f->n++;
}

static void ini_del(inifile *f, int at)
{
    free(f->line[at]);
    memmove(&f->line[at], &f->line[at + 1], (f->n - at - 1) * sizeof(char *));
    f->n--;
}

static void ini_free(inifile *f)
{
    for (int i = 0; i < f->n; i++) free(f->line[i]);
    free(f->line);
}

/* A path without a folder is in the Windows folder, as on Windows. */
static char *ini_path(const char *file)
{
    char *p = ft_local_path(file);
    if (!strchr(p, '/')) {
        char *full = malloc(strlen(windows_dir()) + strlen(p) + 2);
        sprintf(full, "%s/%s", windows_dir(), p);
        free(p);
        p = full;
    }
    return p;
}

static int ini_read(const char *path, inifile *f)
{
    memset(f, 0, sizeof *f);
    f->crlf = 1;
    FILE *fp = fopen(path, "rb");
    if (!fp) return 0;
    char *buf = NULL;
    size_t cap = 0;
    ssize_t len;
    int first = 1;
    while ((len = getline(&buf, &cap, fp)) >= 0) {
        if (first) { f->crlf = len >= 2 && buf[len - 2] == '\r'; first = 0; }
        while (len > 0 && (buf[len - 1] == '\n' || buf[len - 1] == '\r')) buf[--len] = 0;
        char *s = buf;
        if (f->n == 0 && (unsigned char)s[0] == 0xEF && (unsigned char)s[1] == 0xBB && (unsigned char)s[2] == 0xBF) s += 3;
        ini_add(f, f->n, s);
    }
    free(buf);
    fclose(fp);
    return 1;
}

static int ini_write(const char *path, inifile *f)
{
    FILE *fp = fopen(path, "wb");
    if (!fp) return 0;
    for (int i = 0; i < f->n; i++) fprintf(fp, "%s%s", f->line[i], f->crlf ? "\r\n" : "\n");
    return fclose(fp) == 0;
}

static char *trim(char *s)
{
    while (isspace((unsigned char)*s)) s++;
    char *e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* "[name]" lines: the section name, else NULL (into buf). */
static const char *section_of(const char *line, char *buf, size_t cap)
{
    snprintf(buf, cap, "%s", line);
    char *s = trim(buf);
    if (*s != '[') return NULL;
    char *e = strchr(s, ']');
    if (!e) return NULL;
    *e = 0;
    return trim(s + 1);
}

/* "key=value" lines: the key (into buf), value pointer into buf. */
static const char *key_of(const char *line, char *buf, size_t cap, char **value)
{
    snprintf(buf, cap, "%s", line);
    char *s = trim(buf);
    if (*s == ';' || *s == '[' || !*s) return NULL;
    char *eq = strchr(s, '=');
    if (!eq) return NULL;
    *eq = 0;
    if (value) *value = trim(eq + 1);
    return trim(s);
}

/* Index of the section header, or -1; *end is the index after the section's last line. */
static int find_section(inifile *f, const char *section, int *end)
{
    char buf[1024];
    int start = -1;
    for (int i = 0; i < f->n; i++) {
        const char *name = section_of(f->line[i], buf, sizeof buf);
        if (!name) continue;
        if (start >= 0) { *end = i; return start; }
        if (strcasecmp(name, section) == 0) start = i;
    }
    *end = f->n;
    return start;
}

static int copy_list(char **items, int n, char *out, int size)
{
    /* each item zero-terminated, one more zero at the end; truncated lists give size - 2 */
    if (!out || size <= 0) return 0;
    if (size < 2) { out[0] = 0; return 0; }
    int pos = 0;
    for (int i = 0; i < n; i++) {
        int len = (int)strlen(items[i]);
        if (pos + len + 1 > size - 1) {
            int room = size - 2 - pos;
            if (room > 0) { memcpy(out + pos, items[i], room); pos += room; }
            out[pos] = 0;
            out[size - 1] = 0;
            return size - 2;
        }
        memcpy(out + pos, items[i], len + 1);
        pos += len + 1;
    }
    out[pos] = 0;
    return pos;
}

static int profile_get(const char *section, const char *key, const char *def, char *out, int size, const char *file)
{
    if (!out || size <= 0) return 0;
    char *path = ini_path(file ? file : "win.ini");
    inifile f;
    ini_read(path, &f);
    free(path);
    char buf[4096];
    int result;
    if (!section) {
        char *names[1024];
        int n = 0;
        for (int i = 0; i < f.n && n < 1024; i++) {
            const char *s = section_of(f.line[i], buf, sizeof buf);
            if (s) names[n++] = strdup(s);
        }
        result = copy_list(names, n, out, size);
        for (int i = 0; i < n; i++) free(names[i]);
    } else {
        int end, start = find_section(&f, section, &end);
        if (!key) {
            char *keys[4096];
            int n = 0;
            for (int i = start + 1; start >= 0 && i < end && n < 4096; i++) {
                const char *k = key_of(f.line[i], buf, sizeof buf, NULL);
                if (k) keys[n++] = strdup(k);
            }
            result = copy_list(keys, n, out, size);
            for (int i = 0; i < n; i++) free(keys[i]);
        } else {
            const char *found = NULL;
            char *value = NULL;
            for (int i = start + 1; start >= 0 && i < end && !found; i++) {
                const char *k = key_of(f.line[i], buf, sizeof buf, &value);
                if (k && strcasecmp(k, key) == 0) found = value;
            }
            char vbuf[4096];
            if (found) {
                size_t len = strlen(found);
                if (len >= 2 && ((found[0] == '"' && found[len - 1] == '"') || (found[0] == '\'' && found[len - 1] == '\''))) {
                    snprintf(vbuf, sizeof vbuf, "%.*s", (int)len - 2, found + 1);
                    found = vbuf;
                }
            } else {
                snprintf(vbuf, sizeof vbuf, "%s", def ? def : "");
                char *e = vbuf + strlen(vbuf);
                while (e > vbuf && e[-1] == ' ') *--e = 0;
                found = vbuf;
            }
            result = ft_copy_a(found, out, size);
        }
    }
    ini_free(&f);
    return result;
}

static BOOL profile_set(const char *section, const char *key, const char *value, const char *file)
{
    if (!section) return TRUE;   /* flushing the cache: nothing is cached */
    if (!file) { ft_set_error(ERROR_INVALID_PARAMETER); return FALSE; }
    char *path = ini_path(file);
    inifile f;
    ini_read(path, &f);
    char buf[4096], line[8192];
    int end, start = find_section(&f, section, &end);
    if (!key) {
        if (start >= 0) for (int i = end - 1; i >= start; i--) ini_del(&f, i);
    } else {
        int at = -1;
        for (int i = start + 1; start >= 0 && i < end; i++) {
            const char *k = key_of(f.line[i], buf, sizeof buf, NULL);
            if (k && strcasecmp(k, key) == 0) { at = i; break; }
        }
        if (!value) {
            if (at >= 0) ini_del(&f, at);
        } else {
            snprintf(line, sizeof line, "%s=%s", key, value);
            if (at >= 0) { free(f.line[at]); f.line[at] = strdup(line); }
            else if (start >= 0) {
                int last = end;
                while (last - 1 > start && !*trim(strcpy(buf, f.line[last - 1]))) last--;
                ini_add(&f, last, line);
            } else {
                snprintf(buf, sizeof buf, "[%s]", section);
                ini_add(&f, f.n, buf);
                ini_add(&f, f.n, line);
            }
        }
    }
    BOOL ok = ini_write(path, &f);
    if (!ok) ft_set_error(errno == ENOENT ? 3 : ERROR_ACCESS_DENIED);
    free(path);
    ini_free(&f);
    return ok;
}

API DWORD GetPrivateProfileStringA(const char *section, const char *key, const char *def, char *out, DWORD size, const char *file)
{
    return (DWORD)profile_get(section, key, def, out, (int)size, file);
}

API DWORD GetPrivateProfileStringW(const WCHAR *section, const WCHAR *key, const WCHAR *def, WCHAR *out, DWORD size, const WCHAR *file)
{
    char *s = ft_w2u(section), *k = ft_w2u(key), *d = ft_w2u(def), *f = ft_w2u(file);
    char *buf = malloc((size_t)size * 3 + 4);
    int n = profile_get(s, k, d, buf, (int)size * 3 + 4, f);
    DWORD r = 0;
    if (out && size > 0) {
        if (s && k) r = (DWORD)ft_u2w(buf, out, (int)size);
        else {
            /* a list: zero-separated names, one more zero at the end */
            int pos = 0;
            while (pos < n && r + 2 < size) {
                r += (DWORD)ft_u2w(buf + pos, out + r, (int)(size - r - 1)) + 1;
                pos += (int)strlen(buf + pos) + 1;
            }
            out[r] = 0;
        }
    }
    free(buf); free(s); free(k); free(d); free(f);
    return r;
}

API BOOL WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    return profile_set(section, key, value, file);
}

API BOOL WritePrivateProfileStringW(const WCHAR *section, const WCHAR *key, const WCHAR *value, const WCHAR *file)
{
    char *s = ft_w2u(section), *k = ft_w2u(key), *v = ft_w2u(value), *f = ft_w2u(file);
    BOOL r = profile_set(s, k, v, f);
    free(s); free(k); free(v); free(f);
    return r;
}

/* ---- advapi32 ---------------------------------------------------------------------------------- */

static const char *user_name(void)
{
    struct passwd *pw = getpwuid(geteuid());
    if (pw && pw->pw_name) return pw->pw_name;
    const char *u = getenv("USER");
    return u ? u : "";
}

API BOOL GetUserNameA(char *buf, DWORD *size)
{
    if (!size) { ft_set_error(ERROR_INVALID_PARAMETER); return FALSE; }
    const char *u = user_name();
    DWORD n = (DWORD)strlen(u) + 1;
    if (!buf || *size < n) { *size = n; ft_set_error(ERROR_INSUFFICIENT_BUFFER); return FALSE; }
    memcpy(buf, u, n);
    *size = n;
    return TRUE;
}

API BOOL GetUserNameW(WCHAR *buf, DWORD *size)
{
    if (!size) { ft_set_error(ERROR_INVALID_PARAMETER); return FALSE; }
    const char *u = user_name();
    DWORD n = (DWORD)ft_wlen_of_utf8(u) + 1;
    if (!buf || *size < n) { *size = n; ft_set_error(ERROR_INSUFFICIENT_BUFFER); return FALSE; }
    ft_u2w(u, buf, (int)*size);
    *size = n;
    return TRUE;
}

#define TOKEN_HANDLE 0x00E10001

API BOOL OpenProcessToken(HANDLE process, DWORD access, HANDLE *token)
{
    (void)process; (void)access;
    if (!token) { ft_set_error(ERROR_INVALID_PARAMETER); return FALSE; }
    *token = TOKEN_HANDLE;
    return TRUE;
}

typedef struct { DWORD LowPart; LONG HighPart; } LUID;

static BOOL lookup_privilege(const char *name, LUID *luid)
{
    static const char *const names[] = { NULL, NULL, "SeCreateTokenPrivilege", "SeAssignPrimaryTokenPrivilege",
        "SeLockMemoryPrivilege", "SeIncreaseQuotaPrivilege", "SeMachineAccountPrivilege", "SeTcbPrivilege",
        "SeSecurityPrivilege", "SeTakeOwnershipPrivilege", "SeLoadDriverPrivilege", "SeSystemProfilePrivilege",
        "SeSystemtimePrivilege", "SeProfileSingleProcessPrivilege", "SeIncreaseBasePriorityPrivilege",
        "SeCreatePagefilePrivilege", "SeCreatePermanentPrivilege", "SeBackupPrivilege", "SeRestorePrivilege",
        "SeShutdownPrivilege", "SeDebugPrivilege", "SeAuditPrivilege", "SeSystemEnvironmentPrivilege",
        "SeChangeNotifyPrivilege", "SeRemoteShutdownPrivilege", "SeUndockPrivilege", "SeSyncAgentPrivilege",
        "SeEnableDelegationPrivilege", "SeManageVolumePrivilege", "SeImpersonatePrivilege", "SeCreateGlobalPrivilege" };
    if (!name || !luid) { ft_set_error(ERROR_INVALID_PARAMETER); return FALSE; }
    for (DWORD i = 2; i < sizeof names / sizeof names[0]; i++)
        if (strcasecmp(names[i], name) == 0) { luid->LowPart = i; luid->HighPart = 0; return TRUE; }
    ft_set_error(ERROR_NO_SUCH_PRIVILEGE);
    return FALSE;
}

API BOOL LookupPrivilegeValueA(const char *system, const char *name, LUID *luid) { (void)system; return lookup_privilege(name, luid); }
API BOOL LookupPrivilegeValueW(const WCHAR *system, const WCHAR *name, LUID *luid) { (void)system; char *s = ft_w2u(name); BOOL r = lookup_privilege(s, luid); free(s); return r; }

/* The process holds no Windows privileges on this host: the call succeeds and reports that none
   was assigned, as Windows does for a privilege the token lacks. */
API BOOL AdjustTokenPrivileges(HANDLE token, BOOL disableAll, const void *newState, DWORD bufLen, DWORD *prev, DWORD *retLen)
{
    (void)disableAll; (void)newState;
    if (token != TOKEN_HANDLE) { ft_set_error(ERROR_INVALID_HANDLE); return FALSE; }
    if (prev && bufLen >= 4) prev[0] = 0;
    if (retLen) *retLen = 4;
    ft_set_error(ERROR_NOT_ALL_ASSIGNED);
    return TRUE;
}

API BOOL GetTokenInformation(HANDLE token, int cls, void *info, DWORD len, DWORD *retLen)
{
    if (token != TOKEN_HANDLE && token != 0) { ft_set_error(ERROR_INVALID_HANDLE); return FALSE; }
    if (cls != 18 && cls != 20) { ft_set_error(ERROR_INVALID_PARAMETER); return FALSE; }
    if (retLen) *retLen = 4;
    if (!info || len < 4) { ft_set_error(ERROR_INSUFFICIENT_BUFFER); return FALSE; }
    /* 18 TokenElevationType: Default (no split token); 20 TokenElevation: elevated when root */
    *(DWORD *)info = cls == 18 ? 1 : (geteuid() == 0);
    return TRUE;
}

/* ---- shell32 -------------------------------------------------------------------------------------- */

typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;

static int guid_is(const GUID *g, uint32_t d1, uint16_t d2, uint16_t d3, uint64_t d4)
{
    uint8_t b[8];
    for (int i = 0; i < 8; i++) b[i] = (uint8_t)(d4 >> (56 - 8 * i));
    return g->d1 == d1 && g->d2 == d2 && g->d3 == d3 && memcmp(g->d4, b, 8) == 0;
}

/* Known folders are the XDG user folders of the home folder. */
API HRESULT SHGetKnownFolderPath(const GUID *id, DWORD flags, HANDLE token, WCHAR **out)
{
    (void)flags; (void)token;
    if (!out) return E_INVALIDARG;
    *out = NULL;
    if (!id) return E_INVALIDARG;
    const char *home = getenv("HOME");
    if (!home) home = "/";
    char path[4096];
    const char *data = getenv("XDG_DATA_HOME");
    if (guid_is(id, 0x374DE290, 0x123F, 0x4565, 0x916439C4925E467BULL)) snprintf(path, sizeof path, "%s/Downloads", home);
    else if (guid_is(id, 0x4BD8D571, 0x6D19, 0x48D3, 0xBE97422220080E43ULL)) snprintf(path, sizeof path, "%s/Music", home);
    else if (guid_is(id, 0x33E28130, 0x4E1E, 0x4676, 0x835A98395C3BC3BBULL)) snprintf(path, sizeof path, "%s/Pictures", home);
    else if (guid_is(id, 0x18989B1D, 0x99B5, 0x455B, 0x841CAB7C74E4DDFCULL)) snprintf(path, sizeof path, "%s/Videos", home);
    else if (guid_is(id, 0x56784854, 0xC6CB, 0x462B, 0x816988E350ACB882ULL)) snprintf(path, sizeof path, "%s/Contacts", home);
    else if (guid_is(id, 0xBFB9D5E0, 0xC6A9, 0x404C, 0xB2B2AE6DB6AF4968ULL)) snprintf(path, sizeof path, "%s/Links", home);
    else if (guid_is(id, 0xF1B32785, 0x6FBA, 0x4FCF, 0x9D557B8E7F157091ULL)) {
        if (data && *data) snprintf(path, sizeof path, "%s", data);
        else snprintf(path, sizeof path, "%s/.local/share", home);
    } else return E_INVALIDARG;
    int n = ft_wlen_of_utf8(path) + 1;
    *out = malloc((size_t)n * sizeof(WCHAR));
    ft_u2w(path, *out, n);
    return S_OK;
}

/* ---- oleacc / oleaut32 -------------------------------------------------------------------------- */

/* Windows' accessibility (MSAA) servers do not exist for X windows. */
API HRESULT AccessibleObjectFromWindow(HWND hwnd, DWORD id, const void *riid, void **ppv)
{
    (void)hwnd; (void)id; (void)riid;
    if (ppv) *ppv = NULL;
    return E_FAIL;
}

API HRESULT AccessibleObjectFromPoint(POINT pt, void **ppacc, void *child)
{
    (void)pt;
    if (ppacc) *ppacc = NULL;
    if (child) memset(child, 0, 8 + 2 * sizeof(void *));
    return E_FAIL;
}

API HRESULT AccessibleChildren(void *container, LONG start, LONG count, void *children, LONG *obtained)
{
    (void)container; (void)start; (void)count; (void)children;
    if (obtained) *obtained = 0;
    return E_FAIL;
}

static const char *state_text(DWORD bit)
{
    static const char *const t[] = { "unavailable", "selected", "focused", "pressed", "checked", "mixed", "read only",
        "hot tracked", "default", "expanded", "collapsed", "busy", "floating", "marqueed", "animated", "invisible",
        "offscreen", "sizeable", "moveable", "self voicing", "focusable", "selectable", "linked", "traversed",
        "multiple selectable", "extended selectable", "alert low", "alert medium", "alert high", "protected", "has popup" };
    if (bit == 0) return "normal";
    for (int i = 0; i < 31; i++) if (bit == (1u << i)) return t[i];
    return NULL;
}

API UINT GetStateTextA(DWORD bit, char *buf, UINT max)
{
    const char *s = state_text(bit);
    if (!s) return 0;
    if (!buf) return (UINT)strlen(s);
    return (UINT)ft_copy_a(s, buf, (int)max);
}

API UINT GetStateTextW(DWORD bit, WCHAR *buf, UINT max)
{
    const char *s = state_text(bit);
    if (!s) return 0;
    if (!buf) return (UINT)ft_wlen_of_utf8(s);
    return (UINT)ft_u2w(s, buf, (int)max);
}

/* VARIANT: 8 bytes of type and reserved words, then the value (two pointers wide). */
API HRESULT VariantClear(void *v) { if (v) memset(v, 0, 8 + 2 * sizeof(void *)); return S_OK; }

/* ---- mpr / uxtheme -------------------------------------------------------------------------------- */

/* Drive letters are never network connections on this host. */
API DWORD WNetGetConnectionA(const char *local, char *remote, DWORD *len) { (void)local; (void)remote; (void)len; return ERROR_NOT_CONNECTED; }
API DWORD WNetGetConnectionW(const WCHAR *local, WCHAR *remote, DWORD *len) { (void)local; (void)remote; (void)len; return ERROR_NOT_CONNECTED; }

/* No visual style (theme) is active on X windows. */
API HRESULT GetCurrentThemeName(WCHAR *file, int nfile, WCHAR *color, int ncolor, WCHAR *size, int nsize)
{
    if (file && nfile > 0) file[0] = 0;
    if (color && ncolor > 0) color[0] = 0;
    if (size && nsize > 0) size[0] = 0;
    return E_FAIL;
}
