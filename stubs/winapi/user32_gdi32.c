/* Stands in for the user32.dll and gdi32.dll functions that 040_SelvetoALB declares and calls:
 * GetDC / ReleaseDC / GetDeviceCaps (screen colour depth and pixels per inch, read from the X11
 * display: the Xft.dpi resource, else the screen's pixel and millimetre size; 96 dpi and 24 bits
 * only when no display can be opened), FindWindow (top-level X11 windows by title and class),
 * GetSystemMetrics, the clipboard (OpenClipboard, EmptyClipboard, SetClipboardData,
 * CloseClipboard: a clipboard of this process, which owns the handles put on it),
 * CopyEnhMetaFile / DeleteEnhMetaFile over the libgdiplus image handles that Mono's
 * Metafile.GetHenhmetafile returns, the window system menu (GetSystemMenu, GetMenuItemCount,
 * RemoveMenu, DrawMenuBar), GetScrollInfo and SendMessage. libX11 and libgdiplus are opened at
 * run time, so the library builds and loads without them. */
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stdint.h>
#include <dlfcn.h>

typedef unsigned long Window;
typedef struct { char *res_name; char *res_class; } XClassHint;

static void *x11;
static void *dpy;
static void *(*pXOpenDisplay)(const char *);
static int (*pXDefaultScreen)(void *);
static int (*pXDisplayWidth)(void *, int), (*pXDisplayWidthMM)(void *, int);
static int (*pXDisplayHeight)(void *, int), (*pXDisplayHeightMM)(void *, int);
static int (*pXDefaultDepth)(void *, int);
static char *(*pXGetDefault)(void *, const char *, const char *);
static Window (*pXDefaultRootWindow)(void *);
static int (*pXQueryTree)(void *, Window, Window *, Window *, Window **, unsigned int *);
static int (*pXFetchName)(void *, Window, char **);
static int (*pXGetClassHint)(void *, Window, XClassHint *);
static int (*pXFree)(void *);

static void *display(void)
{
    if (dpy || x11) return dpy;
    if (!(x11 = dlopen("libX11.so.6", RTLD_NOW))) { x11 = (void *)1; return NULL; }
    pXOpenDisplay = dlsym(x11, "XOpenDisplay");
    pXDefaultScreen = dlsym(x11, "XDefaultScreen");
    pXDisplayWidth = dlsym(x11, "XDisplayWidth");
    pXDisplayWidthMM = dlsym(x11, "XDisplayWidthMM");
    pXDisplayHeight = dlsym(x11, "XDisplayHeight");
    pXDisplayHeightMM = dlsym(x11, "XDisplayHeightMM");
    pXDefaultDepth = dlsym(x11, "XDefaultDepth");
    pXGetDefault = dlsym(x11, "XGetDefault");
    pXDefaultRootWindow = dlsym(x11, "XDefaultRootWindow");
    pXQueryTree = dlsym(x11, "XQueryTree");
    pXFetchName = dlsym(x11, "XFetchName");
    pXGetClassHint = dlsym(x11, "XGetClassHint");
    pXFree = dlsym(x11, "XFree");
    if (pXOpenDisplay) dpy = pXOpenDisplay(NULL);
    return dpy;
}

/* ---- device contexts: one per GetDC, on the screen of the display ---- */
static int dcs[64];

int GetDC(int hWnd)
{
    for (int i = 0; i < 64; i++)
        if (!dcs[i]) { dcs[i] = 1; return 0x200 + i; }
    return 0;
}

int ReleaseDC(int hWnd, int hdc)
{
    if (hdc < 0x200 || hdc >= 0x200 + 64 || !dcs[hdc - 0x200]) return 0;
    dcs[hdc - 0x200] = 0;
    return 1;
}

#define BITSPIXEL 12
#define LOGPIXELSX 88
#define LOGPIXELSY 90

static int dpi(int pixels, int mm)
{
    char *xft = pXGetDefault ? pXGetDefault(dpy, "Xft", "dpi") : NULL;
    if (xft && atof(xft) > 0) return (int)(atof(xft) + 0.5);
    return mm > 0 ? (int)(pixels * 25.4 / mm + 0.5) : 96;
}

int GetDeviceCaps(int hdc, int nIndex)
{
    void *d;
    int scr;
    if (hdc < 0x200 || hdc >= 0x200 + 64 || !dcs[hdc - 0x200]) return 0;
    d = display();
    scr = d ? pXDefaultScreen(d) : 0;
    switch (nIndex) {
    case BITSPIXEL: return d ? pXDefaultDepth(d, scr) : 24;
    case LOGPIXELSX: return d ? dpi(pXDisplayWidth(d, scr), pXDisplayWidthMM(d, scr)) : 96;
    case LOGPIXELSY: return d ? dpi(pXDisplayHeight(d, scr), pXDisplayHeightMM(d, scr)) : 96;
    }
    return 0;
}

#define SM_CYHSCROLL 3

int GetSystemMetrics(int nIndex)
{
    /* Mono's Windows Forms draws its horizontal scroll bars 16 pixels high on X11 */
    if (nIndex == SM_CYHSCROLL) return 16;
    return 0;
}

/* ---- FindWindow: a window whose title (and class, when one is given) matches, searched from the
 * root down through the window manager's frames ---- */
static Window find_in(Window w, const char *cls, const char *title, int depth)
{
    Window root, parent, *kids = NULL, found = 0;
    unsigned int n = 0;
    char *name = NULL;
    XClassHint hint = { NULL, NULL };
    int ok = 1;
    if (title && pXFetchName(dpy, w, &name)) { ok = name && !strcmp(name, title); pXFree(name); }
    else if (title) ok = 0;
    if (ok && cls && *cls) {
        ok = pXGetClassHint(dpy, w, &hint) && hint.res_class && !strcasecmp(hint.res_class, cls);
        if (hint.res_name) pXFree(hint.res_name);
        if (hint.res_class) pXFree(hint.res_class);
    }
    if (ok && depth > 0) return w;
    if (depth < 3 && pXQueryTree(dpy, w, &root, &parent, &kids, &n)) {
        for (unsigned int i = 0; i < n && !found; i++) found = find_in(kids[i], cls, title, depth + 1);
        if (kids) pXFree(kids);
    }
    return found;
}

int FindWindowA(const char *lpClassName, const char *lpWindowName)
{
    if (!display() || !pXQueryTree) return 0;
    return (int)find_in(pXDefaultRootWindow(dpy), lpClassName, lpWindowName, 0);
}

/* ---- clipboard of this process ---- */
static intptr_t clip_owner = -1;
static intptr_t clip_data[32];
static int clip_format[32], clip_n;
static intptr_t emf[64];

static void *gdiplus(const char *name)
{
    void *h = dlopen("libgdiplus.so.0", RTLD_NOW | RTLD_NOLOAD);
    return h ? dlsym(h, name) : NULL;
}

static int emf_slot(intptr_t h)
{
    for (int i = 0; i < 64; i++) if (h && emf[i] == h) return i;
    return -1;
}

/* an in-memory copy (lpszFile NULL) of the image behind hemfSrc */
intptr_t CopyEnhMetaFileA(intptr_t hemfSrc, const char *lpszFile)
{
    int (*clone)(intptr_t, intptr_t *) = gdiplus("GdipCloneImage");
    intptr_t copy = 0;
    int slot = -1;
    for (int i = 0; i < 64 && slot < 0; i++) if (!emf[i]) slot = i;
    if (!hemfSrc || lpszFile || !clone || slot < 0 || clone(hemfSrc, &copy) || !copy) return 0;
    emf[slot] = copy;
    return copy;
}

int DeleteEnhMetaFile(intptr_t hemf)
{
    int (*dispose)(intptr_t) = gdiplus("GdipDisposeImage");
    int slot = emf_slot(hemf);
    if (slot < 0)
        /* not a copy made here: under Mono the Metafile object keeps its own handle and frees it */
        return hemf != 0;
    for (int i = 0; i < clip_n; i++) if (clip_data[i] == hemf) return 0; /* the clipboard owns it */
    emf[slot] = 0;
    return dispose && dispose(hemf) == 0;
}

int OpenClipboard(intptr_t hWnd)
{
    if (clip_owner != -1) return 0;
    clip_owner = hWnd;
    return 1;
}

int EmptyClipboard(void)
{
    int (*dispose)(intptr_t) = gdiplus("GdipDisposeImage");
    if (clip_owner == -1) return 0;
    for (int i = 0; i < clip_n; i++) {
        int slot = emf_slot(clip_data[i]);
        if (slot >= 0 && dispose) { dispose(clip_data[i]); emf[slot] = 0; }
    }
    clip_n = 0;
    return 1;
}

intptr_t SetClipboardData(int uFormat, intptr_t hMem)
{
    if (clip_owner == -1 || clip_n == 32) return 0;
    for (int i = 0; i < clip_n; i++) if (clip_format[i] == uFormat) { clip_data[i] = hMem; return hMem; }
    clip_format[clip_n] = uFormat;
    clip_data[clip_n++] = hMem;
    return hMem;
}

int CloseClipboard(void)
{
    if (clip_owner == -1) return 0;
    clip_owner = -1;
    return 1;
}

/* ---- system menu: the standard items of a window's system menu, per window ---- */
#define SYSMENU_ITEMS 7 /* Restore, Move, Size, Minimize, Maximize, separator, Close */
static struct { intptr_t hwnd; int count; } menus[64];

intptr_t GetSystemMenu(intptr_t hWnd, int bRevert)
{
    int free_slot = -1;
    for (int i = 0; i < 64; i++) {
        if (menus[i].hwnd == hWnd && hWnd) {
            if (bRevert) { menus[i].hwnd = 0; return 0; } /* back to the default menu; returns NULL */
            return 0x300 + i;
        }
        if (!menus[i].hwnd && free_slot < 0) free_slot = i;
    }
    if (bRevert || !hWnd || free_slot < 0) return 0;
    menus[free_slot].hwnd = hWnd;
    menus[free_slot].count = SYSMENU_ITEMS;
    return 0x300 + free_slot;
}

static int menu_slot(intptr_t hMenu)
{
    return hMenu >= 0x300 && hMenu < 0x300 + 64 && menus[hMenu - 0x300].hwnd ? (int)(hMenu - 0x300) : -1;
}

int GetMenuItemCount(intptr_t hMenu)
{
    int m = menu_slot(hMenu);
    return m < 0 ? -1 : menus[m].count;
}

#define MF_BYPOSITION 0x400

intptr_t RemoveMenu(intptr_t hMenu, int nPosition, int64_t wFlags)
{
    int m = menu_slot(hMenu);
    if (m < 0 || !(wFlags & MF_BYPOSITION) || nPosition < 0 || nPosition >= menus[m].count) return 0;
    menus[m].count--;
    return 1;
}

int DrawMenuBar(intptr_t hWnd)
{
    return hWnd != 0;
}

/* Mono's controls keep their scroll state in managed code and answer no Win32 messages: no
 * scroll information is retrieved (0) and a message sent is not processed (0). */
int GetScrollInfo(intptr_t hWnd, int nBar, void *lpsi)
{
    return 0;
}

int SendMessageA(int hWnd, int Msg, int wParam, int lParam)
{
    return 0;
}
