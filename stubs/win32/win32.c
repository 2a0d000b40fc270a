/* Stand-in for the kernel32/user32 functions that the program declares:
   GetTickCount, GetPrivateProfileStringW, WritePrivateProfileStringW, GetAsyncKeyState and
   SetForegroundWindow. Mono loads it through the <dllmap> lines of the program's app.config.
   Mono hands the VB Declare strings over as UTF-8 char* buffers and copies the returned-string
   buffer back into the VB string (same length in characters) after the call.
   Build: gcc -shared -fPIC -O2 -o libwin32stub.so stubs/win32/win32.c -lX11 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stdint.h>
#include <time.h>
#include <X11/Xlib.h>
#include <X11/keysym.h>

/* Milliseconds since the system started, wrapping like the Windows counter. */
uint32_t GetTickCount(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_BOOTTIME, &ts);
    return (uint32_t)((uint64_t)ts.tv_sec * 1000u + (uint64_t)ts.tv_nsec / 1000000u);
}

/* The code's paths use "\"; here they become "/". The result is freed by the caller. */
static char *host_path(const char *path)
{
    char *p = strdup(path);
    for (char *c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

/* Whole file as a NUL-terminated string, or NULL when it cannot be read. */
static char *read_file(const char *path)
{
    FILE *f = fopen(path, "rb");
    if (!f) return NULL;
    size_t cap = 4096, len = 0, n;
    char *buf = malloc(cap);
    while ((n = fread(buf + len, 1, cap - len - 1, f)) > 0) {
        len += n;
        if (cap - len < 2) buf = realloc(buf, cap *= 2);
    }
    fclose(f);
    buf[len] = 0;
    return buf;
}

static int same(const char *s, size_t len, const char *name)
{
    return strlen(name) == len && strncasecmp(s, name, len) == 0;
}

static void trim(const char **s, const char **e)
{
    while (*s < *e && (**s == ' ' || **s == '\t')) (*s)++;
    while (*e > *s && ((*e)[-1] == ' ' || (*e)[-1] == '\t')) (*e)--;
}

/* Where a key stands in an INI text: its line and value (NULL if absent), and, when the section
   exists, the offset just after its last non-blank line (-1 if the section is absent). */
struct place { const char *line, *line_end, *val, *val_end; long insert_at; };

static void find_key(const char *text, const char *section, const char *key, struct place *pl)
{
    int inside = 0;
    memset(pl, 0, sizeof *pl);
    pl->insert_at = -1;
    for (const char *s = text; *s; ) {
        const char *e = strchr(s, '\n');
        const char *next = e ? e + 1 : s + strlen(s);
        if (!e) e = next;
        if (e > s && e[-1] == '\r') e--;
        const char *ts = s, *te = e;
        trim(&ts, &te);
        if (ts < te && *ts == '[') {
            const char *ns = ts + 1, *ne = memchr(ns, ']', te - ns);
            if (!ne) ne = te;
            trim(&ns, &ne);
            inside = same(ns, ne - ns, section);
            if (inside && pl->insert_at < 0) pl->insert_at = next - text;
        } else if (inside && ts < te) {
            pl->insert_at = next - text;
            const char *eq = memchr(ts, '=', te - ts);
            const char *ke = eq ? eq : te;
            trim(&ts, &ke);
            if (eq && !pl->line && same(ts, ke - ts, key)) {
                pl->line = s; pl->line_end = e;
                pl->val = eq + 1; pl->val_end = te;
                trim(&pl->val, &pl->val_end);
            }
        }
        s = next;
    }
}

/* Copies the value of key in section (or the default) into buf, at most nSize - 1 characters and
   a NUL, and returns the number of characters copied. */
int GetPrivateProfileStringW(const char *section, const char *key, const char *def,
                             char *buf, int nSize, const char *file)
{
    if (!buf || nSize <= 0) return 0;
    const char *v = def ? def : "", *ve = v + strlen(v);
    char *path = host_path(file ? file : "");
    char *text = read_file(path);
    struct place pl;
    if (text && section && key) {
        find_key(text, section, key, &pl);
        if (pl.val) {
            v = pl.val; ve = pl.val_end;
            if (ve - v >= 2 && (*v == '"' || *v == '\'') && ve[-1] == *v) { v++; ve--; }
        }
    }
    size_t len = ve - v;
    if (len > (size_t)nSize - 1) {
        len = nSize - 1;
        while (len > 0 && ((unsigned char)v[len] & 0xC0) == 0x80) len--;
    }
    memmove(buf, v, len);
    buf[len] = 0;
    int chars = 0;
    for (size_t i = 0; i < len; i++)
        if (((unsigned char)buf[i] & 0xC0) != 0x80) chars++;
    free(text);
    free(path);
    return chars;
}

/* Sets key=value in section, creating the file, the section or the key as needed.
   Returns nonzero on success. */
int WritePrivateProfileStringW(const char *section, const char *key, const char *value, const char *file)
{
    if (!section || !key || !value || !file) return 0;
    char *path = host_path(file);
    char *text = read_file(path);
    if (!text) text = strdup("");
    struct place pl;
    find_key(text, section, key, &pl);

    size_t cut_from, cut_to;
    const char *lead = "", *tail = "\r\n";
    char *header = NULL;
    if (pl.line) {                          /* replace the key's line */
        cut_from = pl.line - text; cut_to = pl.line_end - text; tail = "";
    } else {
        cut_from = cut_to = pl.insert_at >= 0 ? (size_t)pl.insert_at : strlen(text);
        if (cut_from > 0 && text[cut_from - 1] != '\n') lead = "\r\n";
        if (pl.insert_at < 0) {             /* new section at the end */
            header = malloc(strlen(section) + 5);
            sprintf(header, "[%s]\r\n", section);
        }
    }
    FILE *f = fopen(path, "wb");
    int ok = f != NULL;
    if (f) {
        fwrite(text, 1, cut_from, f);
        fprintf(f, "%s%s%s=%s%s", lead, header ? header : "", key, value, tail);
        fputs(text + cut_to, f);
        ok = fclose(f) == 0;
    }
    free(header);
    free(text);
    free(path);
    return ok;
}

/* High bit set while the key is down on the X display's keyboard; 0 without a display.
   Knows the keys the program polls: letters (Keys.A to Keys.Z) and Keys.ControlKey. */
short GetAsyncKeyState(int vkey)
{
    static Display *dpy;
    static int tried;
    if (!tried) { tried = 1; dpy = XOpenDisplay(NULL); }
    if (!dpy) return 0;

    KeySym syms[2];
    int n = 0;
    if (vkey >= 'A' && vkey <= 'Z') syms[n++] = XK_a + (vkey - 'A');
    else if (vkey == 17) { syms[n++] = XK_Control_L; syms[n++] = XK_Control_R; }

    char keys[32];
    XQueryKeymap(dpy, keys);
    for (int i = 0; i < n; i++) {
        KeyCode kc = XKeysymToKeycode(dpy, syms[i]);
        if (kc && (keys[kc / 8] & (1 << (kc % 8)))) return (short)0x8000;
    }
    return 0;
}

/* Window order is left to the window manager; the call reports success. */
int SetForegroundWindow(void *hwnd)
{
    (void)hwnd;
    return 1;
}
