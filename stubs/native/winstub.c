/*
 * Native stand-in for the Windows DLLs that the programs call through Declare, which do not
 * exist on this host. Built by gcc and laid beside each program and test assembly as
 * libkernel32.so, libuser32.so and "libHook DLL.so", the names Mono looks for.
 *
 * - kernel32's profile functions, doing the real work on INI files as Windows does: sections and
 *   keys match without regard to case, a missing key gives the default, writing creates the
 *   file, section or key, and '\' in a file name is taken as '/'.
 * - "Hook DLL.dll": SetHook and RemoveHook. There are no other programs' windows to watch here,
 *   so both return success and do nothing else.
 * - user32: FindWindowA and FindWindowExA find nothing (no taskbar here); AnimateWindow succeeds.
 * - user32's GetDC and ReleaseDC, gdi32's CreateCompatibleDC, CreateCompatibleBitmap and
 *   SelectObject, psapi's EmptyWorkingSet: a plain stand-in for the renderer, so that a skin
 *   loads; nothing is drawn. BorderSkin.exe.config sends gdi32, user32 and psapi here
 *   (dllmap.config beside this file).
 * - fopen, with '\' mapped to '/', for LD_PRELOAD: native code (libgdiplus) opens image files
 *   given Windows paths.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static FILE *real_fopen(const char *path, const char *mode)
{
    static FILE *(*next)(const char *, const char *);
    if (!next) next = (FILE *(*)(const char *, const char *))dlsym(RTLD_NEXT, "fopen");
    char *p = unix_path(path);
    FILE *f = next(p, mode);
    free(p);
    return f;
}

FILE *fopen(const char *path, const char *mode) { return real_fopen(path, mode); }
FILE *fopen64(const char *path, const char *mode) { return real_fopen(path, mode); }

/* ---- INI files: read into lines, edited, written back ---- */

typedef struct { char **line; int count; } Ini;

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

static void ini_read(Ini *ini, const char *file)
{
    char buf[4096];
    FILE *f = real_fopen(file, "r");
    ini->line = NULL; ini->count = 0;
    if (!f) return;
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        ini->line = realloc(ini->line, sizeof(char *) * (ini->count + 1));
        ini->line[ini->count++] = strdup(buf);
    }
    fclose(f);
}

static int ini_write(Ini *ini, const char *file)
{
    FILE *f = real_fopen(file, "w");
    int i;
    if (!f) return 0;
    for (i = 0; i < ini->count; i++) fprintf(f, "%s\r\n", ini->line[i]);
    fclose(f);
    return 1;
}

static void ini_free(Ini *ini)
{
    int i;
    for (i = 0; i < ini->count; i++) free(ini->line[i]);
    free(ini->line);
}

/* The section named in a "[name]" line, copied to out; 0 when the line is no section header. */
static int section_of(const char *line, char *out, size_t size)
{
    char tmp[4096], *s, *e;
    snprintf(tmp, sizeof tmp, "%s", line);
    s = trim(tmp);
    if (*s != '[' || !(e = strchr(s, ']'))) return 0;
    *e = 0;
    snprintf(out, size, "%s", trim(s + 1));
    return 1;
}

/* Index of the section's header line, or -1. */
static int find_section(Ini *ini, const char *section)
{
    char name[4096];
    int i;
    for (i = 0; i < ini->count; i++)
        if (section_of(ini->line[i], name, sizeof name) && !strcasecmp(name, section)) return i;
    return -1;
}

/* Index past the section's last line. */
static int section_end(Ini *ini, int header)
{
    char name[4096];
    int i;
    for (i = header + 1; i < ini->count; i++)
        if (section_of(ini->line[i], name, sizeof name)) break;
    return i;
}

/* Index of the key's line in the section, or -1; *value points into the line. */
static int find_key(Ini *ini, int header, const char *key, char **value)
{
    int i, end = section_end(ini, header);
    for (i = header + 1; i < end; i++) {
        char *eq = strchr(ini->line[i], '='), tmp[4096];
        if (!eq) continue;
        snprintf(tmp, sizeof tmp, "%.*s", (int)(eq - ini->line[i]), ini->line[i]);
        if (!strcasecmp(trim(tmp), key)) {
            if (value) *value = eq + 1;
            return i;
        }
    }
    return -1;
}

static void remove_lines(Ini *ini, int from, int to)
{
    int i;
    for (i = from; i < to; i++) free(ini->line[i]);
    memmove(ini->line + from, ini->line + to, sizeof(char *) * (ini->count - to));
    ini->count -= to - from;
}

static void insert_line(Ini *ini, int at, char *text)
{
    ini->line = realloc(ini->line, sizeof(char *) * (ini->count + 1));
    memmove(ini->line + at + 1, ini->line + at, sizeof(char *) * (ini->count - at));
    ini->line[at] = text;
    ini->count++;
}

/* The key's value, trimmed, into out; 0 when the section or key is missing. */
static int lookup(const char *section, const char *key, const char *file, char *out, size_t size)
{
    Ini ini;
    char *value;
    int header, found = 0;
    ini_read(&ini, file);
    header = find_section(&ini, section);
    if (header >= 0 && find_key(&ini, header, key, &value) >= 0) {
        char tmp[4096];
        snprintf(tmp, sizeof tmp, "%s", value);
        snprintf(out, size, "%s", trim(tmp));
        found = 1;
    }
    ini_free(&ini);
    return found;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def,
                            char *ret, int size, const char *file)
{
    char value[4096];
    if (size <= 0) return 0;
    if (!lookup(section, key, file, value, sizeof value))
        snprintf(value, sizeof value, "%s", def ? def : "");
    snprintf(ret, size, "%s", value);
    return (int)strlen(ret);
}

int GetPrivateProfileInt(const char *section, const char *key, int def, const char *file)
{
    char value[4096];
    if (!lookup(section, key, file, value, sizeof value)) return def;
    return (int)strtol(value, NULL, 10);
}

/* A NULL key deletes the section, a NULL value deletes the key; all NULL only flushes. */
int WritePrivateProfileString(const char *section, const char *key, const char *value,
                              const char *file)
{
    Ini ini;
    int header, at, ok;
    char *text;
    if (!section) return 1;
    ini_read(&ini, file);
    header = find_section(&ini, section);
    if (!key) {
        if (header >= 0) remove_lines(&ini, header, section_end(&ini, header));
    } else if (!value) {
        if (header >= 0 && (at = find_key(&ini, header, key, NULL)) >= 0) remove_lines(&ini, at, at + 1);
    } else {
        if (header < 0) {
            text = malloc(strlen(section) + 3);
            sprintf(text, "[%s]", section);
            insert_line(&ini, ini.count, text);
            header = ini.count - 1;
        }
        text = malloc(strlen(key) + strlen(value) + 2);
        sprintf(text, "%s=%s", key, value);
        if ((at = find_key(&ini, header, key, NULL)) >= 0) {
            free(ini.line[at]);
            ini.line[at] = text;
        } else {
            at = section_end(&ini, header);
            while (at > header + 1 && ini.line[at - 1][strspn(ini.line[at - 1], " \t")] == 0) at--;
            insert_line(&ini, at, text);
        }
    }
    ok = ini_write(&ini, file);
    ini_free(&ini);
    return ok;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    return WritePrivateProfileString(section, key, value, file);
}

/* Each name followed by a NUL, the list ended by another NUL; the count excludes the last NUL. */
int GetPrivateProfileSectionNames(char *ret, int size, const char *file)
{
    Ini ini;
    char name[4096];
    int i, used = 0;
    if (size < 2) return 0;
    ini_read(&ini, file);
    for (i = 0; i < ini.count; i++) {
        int len;
        if (!section_of(ini.line[i], name, sizeof name)) continue;
        len = (int)strlen(name);
        if (used + len + 2 > size) break;
        memcpy(ret + used, name, len + 1);
        used += len + 1;
    }
    ret[used] = 0;
    ini_free(&ini);
    return used;
}

/* ---- "Hook DLL.dll" and user32 ---- */

int SetHook(void) { return 1; }
int RemoveHook(void) { return 1; }
int FindWindowA(const char *cls, const char *title) { return 0; }
int FindWindowExA(int parent, int after, const char *cls, const char *title) { return 0; }
int AnimateWindow(void *hwnd, int time, int flags) { return 1; }

/* ---- user32, gdi32 and psapi: a plain stand-in for Windows' renderer, so that a skin loads ---- */

static int no_object;

/* Screen DCs, bitmaps and the object a DC held: handles that nothing draws to. */
void *GetDC(void *hwnd) { return &no_object; }
int ReleaseDC(void *hwnd, void *dc) { return 1; }
void *CreateCompatibleBitmap(void *dc, int width, int height) { return &no_object; }
void *SelectObject(void *dc, void *object) { return &no_object; }
int EmptyWorkingSet(void *process) { return 1; }

/* libgdiplus takes an HDC given to Graphics.FromHdc as its own graphics object, so the memory DC
 * is the graphics of a 1x1 bitmap made by libgdiplus itself; 0 when libgdiplus can't be had. */
void *CreateCompatibleDC(void *dc)
{
    static int (*from_scan0)(int, int, int, int, void *, void **);
    static int (*graphics_of)(void *, void **);
    void *bitmap = NULL, *graphics = NULL;
    if (!from_scan0) {
        void *gdiplus = dlopen("libgdiplus.so.0", RTLD_LAZY);
        if (!gdiplus) return NULL;
        graphics_of = (int (*)(void *, void **))dlsym(gdiplus, "GdipGetImageGraphicsContext");
        from_scan0 = (int (*)(int, int, int, int, void *, void **))dlsym(gdiplus, "GdipCreateBitmapFromScan0");
    }
    if (!from_scan0 || !graphics_of || from_scan0(1, 1, 0, 0x26200A /* 32bpp ARGB */, NULL, &bitmap)
        || graphics_of(bitmap, &graphics)) return NULL;
    return graphics;
}
