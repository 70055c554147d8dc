/* Stand-in for the Windows user32/kernel32 entry points that the add-ins declare (mapped by dllmap.config under Mono). */
#include <ctype.h>
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>

/* The program's own window is the only window: every handle names it. */
#define HWND_SELF 1
static const char title[] = "RevitHost";
typedef int (*WNDENUMPROC)(intptr_t hwnd, intptr_t lParam);

int64_t FindWindowA(const char *cls, const char *name) { return HWND_SELF; }
int64_t SetForegroundWindow(intptr_t hwnd) { return 1; }
int64_t GetWindow(int64_t hwnd, int64_t cmd) { return 0; }
int64_t GetWindowTextLengthA(int64_t hwnd) { return sizeof title - 1; }
int EndTask(intptr_t hwnd) { return 1; }
intptr_t PostMessage(intptr_t hwnd, int msg, int wParam, intptr_t lParam) { return 1; }
intptr_t SendMessage(intptr_t hwnd, int msg, int wParam, intptr_t lParam) { return 0; }
int ShowWindow(intptr_t hwnd, int cmd) { return 1; }
int MoveWindow(intptr_t hwnd, int x, int y, int w, int h, int repaint) { return 1; }
int EnumWindows(WNDENUMPROC proc, intptr_t lParam) { proc(HWND_SELF, lParam); return 1; }
/* The program's window has no child windows. */
int EnumChildWindows(intptr_t parent, WNDENUMPROC proc, intptr_t lParam) { return 0; }
int SetProcessWorkingSetSize(intptr_t process, int min, int max) { return 1; }

int GetWindowRect(intptr_t hwnd, int32_t *rect)
{
    rect[0] = 0; rect[1] = 0; rect[2] = 1280; rect[3] = 800;
    return 1;
}

int64_t GetWindowTextA(int64_t hwnd, char *buf, int64_t max)
{
    int64_t n = sizeof title - 1;
    if (max <= 0) return 0;
    if (n > max - 1) n = max - 1;
    memcpy(buf, title, n);
    buf[n] = 0;
    return n;
}

/* Adds one name to a list of NUL-ended names closed by a second NUL; cuts the list when full. */
static void list_add(char *out, unsigned size, unsigned *n, int *full, const char *s)
{
    unsigned len = strlen(s);
    if (*full) return;
    if (*n + len + 2 > size) {
        len = *n + 2 < size ? size - 2 - *n : 0;
        memcpy(out + *n, s, len);
        *n = size - 2; out[*n] = out[*n + 1] = 0; *full = 1;
        return;
    }
    memcpy(out + *n, s, len);
    *n += len; out[(*n)++] = 0;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Windows semantics: NULL section lists the sections, NULL key lists the section's keys;
   a missing key gives the default; returns the characters copied (size-1, or size-2 for a list, when cut). */
unsigned GetPrivateProfileString(const char *app, const char *key, const char *def,
                                 char *out, unsigned size, const char *file)
{
    char line[4096], path[4096], *p, *v;
    const char *val = def ? def : "";
    unsigned n = 0, len = strlen(val);
    int in = 0, full = 0;
    FILE *f;
    if (!out || size == 0) return 0;
    if (size < 2 && (!app || !key)) { out[0] = 0; return 0; }
    while (len > 0 && val[len - 1] == ' ') len--;
    snprintf(path, sizeof path, "%s", file ? file : "");
    if (!(f = fopen(path, "r"))) {
        for (p = path; *p; p++) if (*p == '\\') *p = '/';
        f = fopen(path, "r");
    }
    while (f && fgets(line, sizeof line, f)) {
        p = trim(line);
        if (*p == ';' || *p == 0) continue;
        if (*p == '[') {
            if (!(v = strchr(p, ']'))) continue;
            *v = 0; p = trim(p + 1);
            in = app && !strcasecmp(p, app);
            if (!app) list_add(out, size, &n, &full, p);
            continue;
        }
        if (!in || !(v = strchr(p, '='))) continue;
        *v++ = 0; p = trim(p); v = trim(v);
        if (!key) { list_add(out, size, &n, &full, p); continue; }
        if (strcasecmp(p, key)) continue;
        len = strlen(v);
        if (len >= 2 && (*v == '"' || *v == '\'') && v[len - 1] == *v) { v++; len -= 2; }
        val = v;
        break;
    }
    if (f) fclose(f);
    if (!app || !key) { if (!full) out[n] = 0; return n; }
    if (len > size - 1) len = size - 1;
    memcpy(out, val, len);
    out[len] = 0;
    return len;
}
