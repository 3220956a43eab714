/*
 * Stand-in for the Windows DLLs kernel32, gdi32 and user32, which are not to be had here: only the
 * calls that the program makes through its Declare statements. The program's App.config maps the
 * three DLL names to this library. INI files are plain text files; regions are lists of
 * rectangles behind small integer handles; window shapes, the pointer and the window under it
 * come from the X server (X Shape extension).
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <X11/Xlib.h>
#include <X11/extensions/shape.h>

/* ---- kernel32: INI files ---- */

/* The file name arrives as a Windows path: backslashes become slashes. */
static char *unix_path(const char *file)
{
    char *path = strdup(file), *c;
    for (c = path; *c; c++)
        if (*c == '\\') *c = '/';
    return path;
}

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = 0;
    return s;
}

/* For a "[name]" line, the name; else NULL. Changes line. */
static char *section_name(char *line)
{
    char *s = trim(line), *end = strchr(s, ']');
    if (*s != '[' || !end) return NULL;
    *end = 0;
    return trim(s + 1);
}

/* For a "key=value" line whose key is key (any case), the value; else NULL. Changes line. */
static char *key_value(char *line, const char *key)
{
    char *equals = strchr(line, '=');
    if (!equals) return NULL;
    *equals = 0;
    return strcasecmp(trim(line), key) ? NULL : trim(equals + 1);
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *buffer, int size, const char *file)
{
    char line[1024], copy[1024], *name, *found = NULL, *path = unix_path(file);
    FILE *in = fopen(path, "r");
    int in_section = 0, n;
    free(path);
    while (in && !found && fgets(line, sizeof line, in)) {
        if ((name = section_name(strcpy(copy, line))))
            in_section = !strcasecmp(name, section);
        else if (in_section)
            found = key_value(strcpy(copy, line), key);
    }
    if (in) fclose(in);
    if (!found) found = def ? (char *)def : "";
    n = (int)strlen(found);
    if (n > size - 1) n = size - 1;
    memmove(buffer, found, n);
    buffer[n] = 0;
    return n;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    char line[1024], copy[1024], *name, *text = NULL, *path = unix_path(file);
    size_t length = 0;
    FILE *in = fopen(path, "r"), *out = open_memstream(&text, &length);
    int in_section = 0, seen = 0, done = 0, ok;
    while (in && fgets(line, sizeof line, in)) {
        if ((name = section_name(strcpy(copy, line)))) {
            if (in_section && !done) {  /* the key goes at the end of its section */
                fprintf(out, "%s=%s\r\n", key, value);
                done = 1;
            }
            in_section = !strcasecmp(name, section);
            seen |= in_section;
        } else if (in_section && !done && key_value(strcpy(copy, line), key)) {
            fprintf(out, "%s=%s\r\n", key, value);
            done = 1;
            continue;
        }
        fputs(line, out);
    }
    if (in) fclose(in);
    if (!done) {
        fflush(out);
        if (length && text[length - 1] != '\n') fputs("\r\n", out);
        if (!seen) fprintf(out, "[%s]\r\n", section);
        fprintf(out, "%s=%s\r\n", key, value);
    }
    fclose(out);
    out = fopen(path, "w");
    free(path);
    ok = out && fwrite(text, 1, length, out) == length;
    if (out) ok = !fclose(out) && ok;
    free(text);
    return ok;
}

/* ---- gdi32: regions ---- */

typedef struct {
    int count;
    XRectangle *rects;
} Rgn;

static Rgn **regions;
static int region_slots;

static Rgn *region(int handle)
{
    return handle > 0 && handle <= region_slots ? regions[handle - 1] : NULL;
}

int CreateRectRgn(int x1, int y1, int x2, int y2)
{
    Rgn *rgn = calloc(1, sizeof *rgn);
    int slot = 0;
    if (x2 > x1 && y2 > y1) {  /* the right and bottom edges are not part of it */
        rgn->rects = malloc(sizeof *rgn->rects);
        rgn->rects[0] = (XRectangle){ x1, y1, x2 - x1, y2 - y1 };
        rgn->count = 1;
    }
    while (slot < region_slots && regions[slot]) slot++;
    if (slot == region_slots)
        regions = realloc(regions, ++region_slots * sizeof *regions);
    regions[slot] = rgn;
    return slot + 1;
}

#define RGN_OR 2

/* Only RGN_OR: dest becomes the union of src1 and src2; dest may be one of them. */
int CombineRgn(int dest, int src1, int src2, int mode)
{
    Rgn *d = region(dest), *a = region(src1), *b = region(src2);
    XRectangle *rects;
    if (!d || !a || !b || mode != RGN_OR) return 0;
    rects = malloc((a->count + b->count + 1) * sizeof *rects);
    memcpy(rects, a->rects, a->count * sizeof *rects);
    memcpy(rects + a->count, b->rects, b->count * sizeof *rects);
    d->count = a->count + b->count;
    free(d->rects);
    d->rects = rects;
    return d->count == 0 ? 1 : d->count == 1 ? 2 : 3;  /* NULLREGION, SIMPLEREGION, COMPLEXREGION */
}

int DeleteObject(int handle)
{
    Rgn *rgn = region(handle);
    if (!rgn) return 0;
    free(rgn->rects);
    free(rgn);
    regions[handle - 1] = NULL;
    return 1;
}

/* ---- user32: window shape, pointer ---- */

static Display *display(void)
{
    static Display *shared;
    if (!shared) shared = XOpenDisplay(NULL);
    return shared;
}

static Window parent_of(Display *d, Window w, Window *root)
{
    Window parent = 0, *children = NULL;
    unsigned int count;
    if (XQueryTree(d, w, root, &parent, &children, &count) && children) XFree(children);
    return parent;
}

/* Has the window and all inside it painted again. */
static void redraw_all(Display *d, Window w)
{
    Window root, parent, *children = NULL;
    unsigned int count, i;
    XClearArea(d, w, 0, 0, 0, 0, True);
    if (XQueryTree(d, w, &root, &parent, &children, &count) && children) {
        for (i = 0; i < count; i++) redraw_all(d, children[i]);
        XFree(children);
    }
}

/* The window takes the region as its shape; the region is then the system's, and is released here
   once copied. A form's inner window sits in an outer, top-level window, which takes the shape too,
   so the desktop shows around it. */
int SetWindowRgn(int hwnd, int hrgn, int redraw)
{
    Display *d = display();
    Rgn *rgn = region(hrgn);
    Window w = (Window)(unsigned int)hwnd, root, outer, outer_root, child;
    int x, y;
    if (!d || !rgn) return 0;
    XShapeCombineRectangles(d, w, ShapeBounding, 0, 0, rgn->rects, rgn->count, ShapeSet, Unsorted);
    outer = parent_of(d, w, &root);
    if (outer && outer != root && parent_of(d, outer, &outer_root) == outer_root &&
        XTranslateCoordinates(d, w, outer, 0, 0, &x, &y, &child))
        XShapeCombineRectangles(d, outer, ShapeBounding, x, y, rgn->rects, rgn->count, ShapeSet, Unsorted);
    DeleteObject(hrgn);
    if (redraw) redraw_all(d, w);
    XFlush(d);
    return 1;
}

int GetCursorPos(int *point)
{
    Display *d = display();
    Window root, child;
    int x, y;
    unsigned int mask;
    if (!d || !XQueryPointer(d, DefaultRootWindow(d), &root, &child, &point[0], &point[1], &x, &y, &mask))
        return 0;
    return 1;
}

/* The deepest window at the screen point, or 0 where there is none but the root. */
int WindowFromPoint(int x, int y)
{
    Display *d = display();
    Window root, w, child;
    int cx, cy;
    if (!d) return 0;
    root = w = DefaultRootWindow(d);
    while (XTranslateCoordinates(d, root, w, x, y, &cx, &cy, &child) && child)
        w = child;
    return w == root ? 0 : (int)w;
}
