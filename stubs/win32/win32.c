/*
 * Win32 stand-in: a plain native replacement for the part of the Windows API (user32, gdi32,
 * kernel32, shell32) that XMsgLib's NativeMethods declares, which these machines lack. Mono maps
 * the DLLs to this library through XMsgLib.dll.config. It keeps what the caller hands it (windows
 * with their class, text, style, place, size, parent, id, font, icon and check state; fonts,
 * device contexts, brushes, bitmaps, icons, cursors, modules) and answers from that.
 * One desktop window and one monitor: its size is WIN32_SCREEN ("WIDTHxHEIGHT"), else 1024x768;
 * "WIDTHxHEIGHT+X+Y" places the monitor at X,Y on the desktop.
 * Strings are UTF-16, as in the W functions.
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

typedef uint16_t wchar;
typedef struct { int32_t left, top, right, bottom; } RECT;
typedef struct { int32_t x, y; } POINT;
typedef struct {
    int32_t lfHeight, lfWidth, lfEscapement, lfOrientation, lfWeight;
    uint8_t lfItalic, lfUnderline, lfStrikeOut, lfCharSet, lfOutPrecision, lfClipPrecision, lfQuality, lfPitchAndFamily;
    wchar lfFaceName[32];
} LOGFONTW;
typedef struct {
    int32_t cbSize, iBorderWidth, iScrollWidth, iScrollHeight, iCaptionWidth, iCaptionHeight;
    LOGFONTW lfCaptionFont;
    int32_t iSmCaptionWidth, iSmCaptionHeight;
    LOGFONTW lfSmCaptionFont;
    int32_t iMenuWidth, iMenuHeight;
    LOGFONTW lfMenuFont, lfStatusFont, lfMessageFont;
} NONCLIENTMETRICSW;
typedef struct {
    int32_t tmHeight, tmAscent, tmDescent, tmInternalLeading, tmExternalLeading, tmAveCharWidth, tmMaxCharWidth,
        tmWeight, tmOverhang, tmDigitizedAspectX, tmDigitizedAspectY;
    wchar tmFirstChar, tmLastChar, tmDefaultChar, tmBreakChar;
    uint8_t tmItalic, tmUnderlined, tmStruckOut, tmPitchAndFamily, tmCharSet;
} TEXTMETRICW;
typedef struct {
    uint32_t cbSize, uFlags;
    intptr_t hwnd, uId;
    RECT rect;
    intptr_t hinst;
    wchar *lpszText;
    intptr_t lParam;
    void *lpReserved;
} TOOLINFOW;
typedef struct { uint32_t cbSize; RECT rcMonitor, rcWork; uint32_t dwFlags; wchar szDevice[32]; } MONITORINFOEXW;
typedef struct {
    wchar dmDeviceName[32];
    uint16_t dmSpecVersion, dmDriverVersion, dmSize, dmDriverExtra;
    uint32_t dmFields;
    int32_t dmPositionX, dmPositionY;
    uint32_t dmDisplayOrientation, dmDisplayFixedOutput;
    int16_t dmColor, dmDuplex, dmYResolution, dmTTOption, dmCollate;
    wchar dmFormName[32];
    uint16_t dmLogPixels;
    uint32_t dmBitsPerPel, dmPelsWidth, dmPelsHeight, dmDisplayFlags, dmDisplayFrequency, dmICMMethod, dmICMIntent,
        dmMediaType, dmDitherType, dmReserved1, dmReserved2, dmPanningWidth, dmPanningHeight;
} DEVMODEW;
typedef struct { intptr_t hIcon; int32_t iIcon; uint32_t dwAttributes; wchar szDisplayName[260]; wchar szTypeName[80]; } SHFILEINFOW;

/* ---- windows ---- */
#define MAXWIN 8192
#define WINBASE 0x10000
typedef struct {
    int alive;
    wchar cls[64], *text, *tiptext;
    uint32_t style, exstyle;
    int x, y, w, h, id, tipwidth;
    intptr_t parent, font, icon, check;
} Window;
static Window wins[MAXWIN];
static int nwins = 1; /* slot 0 is the desktop */

static Window *win(intptr_t h)
{
    if (h < WINBASE || h >= WINBASE + nwins) return NULL;
    Window *w = &wins[h - WINBASE];
    return w->alive ? w : NULL;
}

/* ---- GDI and other objects ---- */
enum { O_NONE, O_FONT, O_BRUSH, O_BITMAP, O_PEN, O_ICON, O_CURSOR, O_DC, O_MODULE };
#define MAXOBJ 65536
#define OBJBASE 0x1000000
typedef struct { int type, stock; LOGFONTW lf; intptr_t font, brush, bitmap; } Object;
static Object objs[MAXOBJ];
static int nobjs = 1;

static intptr_t newobj(int type)
{
    if (nobjs >= MAXOBJ) return 0;
    memset(&objs[nobjs], 0, sizeof(Object));
    objs[nobjs].type = type;
    return OBJBASE + nobjs++;
}

static Object *obj(intptr_t h, int type)
{
    if (h < OBJBASE || h >= OBJBASE + nobjs) return NULL;
    Object *o = &objs[h - OBJBASE];
    return o->type != O_NONE && (type == O_NONE || o->type == type) ? o : NULL;
}

static int freeobj(intptr_t h, int type)
{
    Object *o = obj(h, type);
    if (!o) return 0;
    if (!o->stock) o->type = O_NONE;
    return 1;
}

static void setw(wchar *dst, const char *src, int max)
{
    int i = 0;
    for (; src[i] && i < max - 1; i++) dst[i] = (unsigned char)src[i];
    dst[i] = 0;
}

static int wlen(const wchar *s) { int n = 0; while (s && s[n]) n++; return n; }

static wchar *wdup(const wchar *s)
{
    int n = wlen(s);
    wchar *d = malloc((n + 1) * sizeof(wchar));
    if (s) memcpy(d, s, n * sizeof(wchar));
    d[n] = 0;
    return d;
}

static char *narrow(const wchar *s)
{
    int n = wlen(s);
    char *d = malloc(n * 3 + 1), *p = d;
    for (int i = 0; i < n; i++) {
        unsigned c = s[i];
        if (c < 0x80) *p++ = c;
        else if (c < 0x800) { *p++ = 0xC0 | c >> 6; *p++ = 0x80 | (c & 63); }
        else { *p++ = 0xE0 | c >> 12; *p++ = 0x80 | ((c >> 6) & 63); *p++ = 0x80 | (c & 63); }
    }
    *p = 0;
    return d;
}

static int file_exists(const wchar *path)
{
    if (!path) return 0;
    char *p = narrow(path);
    int ok = access(p, R_OK) == 0;
    free(p);
    return ok;
}

/* The monitor's size and its place on the desktop, from WIN32_SCREEN. */
static void screen(int *w, int *h, int *x, int *y)
{
    const char *s = getenv("WIN32_SCREEN");
    *w = 1024; *h = 768; *x = *y = 0;
    if (s) sscanf(s, "%dx%d+%d+%d", w, h, x, y);
}

static void message_font(LOGFONTW *lf)
{
    memset(lf, 0, sizeof *lf);
    lf->lfHeight = -12;
    lf->lfWeight = 400;
    lf->lfCharSet = 1;
    setw(lf->lfFaceName, "Segoe UI", 32);
}

/* GetStockObject(SYSTEM_FONT): the font a new device context starts with. */
static intptr_t system_font(void);

/* ---- kernel32 ---- */
static intptr_t this_module;

intptr_t GetModuleHandleW(const wchar *name)
{
    if (name) return 0;
    if (!this_module) this_module = newobj(O_MODULE), objs[this_module - OBJBASE].stock = 1;
    return this_module;
}

intptr_t LoadLibraryW(const wchar *file) { return file_exists(file) ? newobj(O_MODULE) : 0; }
int FreeLibrary(intptr_t h) { return freeobj(h, O_MODULE); }

int MulDiv(int a, int b, int c)
{
    if (c == 0) return -1;
    long long p = (long long)a * b;
    return (int)((p + ((p < 0) != (c < 0) ? -(long long)llabs(c) / 2 : llabs(c) / 2)) / c);
}

/* ---- user32: windows ---- */
intptr_t GetDesktopWindow(void)
{
    if (!wins[0].alive) {
        int x, y;
        wins[0].alive = 1;
        screen(&wins[0].w, &wins[0].h, &x, &y);
        setw(wins[0].cls, "#32769", 64);
        wins[0].text = wdup(NULL);
    }
    return WINBASE;
}

int IsWindow(intptr_t h) { return win(h) != NULL; }

intptr_t CreateWindowExW(uint32_t exstyle, const wchar *cls, const wchar *text, uint32_t style, int x, int y,
                         int w, int h, intptr_t parent, intptr_t menu, intptr_t inst, void *param)
{
    (void)inst; (void)param;
    GetDesktopWindow();
    if (nwins >= MAXWIN || !cls || (parent && !win(parent)) || ((style & 0x40000000) && !parent)) return 0;
    Window *n = &wins[nwins];
    memset(n, 0, sizeof *n);
    n->alive = 1;
    for (int i = 0; i < 63 && cls[i]; i++) n->cls[i] = cls[i];
    n->text = wdup(text);
    n->style = style;
    n->exstyle = exstyle;
    n->x = x == (int)0x80000000 ? 0 : x;
    n->y = x == (int)0x80000000 ? 0 : y;
    n->w = w == (int)0x80000000 ? 0 : w;
    n->h = w == (int)0x80000000 ? 0 : h;
    n->parent = parent;
    n->id = (style & 0x40000000) ? (int)menu : 0;
    return WINBASE + nwins++;
}

int DestroyWindow(intptr_t h)
{
    Window *w = win(h);
    if (!w || h == WINBASE) return 0;
    for (int i = 1; i < nwins; i++)
        if (wins[i].alive && wins[i].parent == h) DestroyWindow(WINBASE + i);
    free(w->text);
    free(w->tiptext);
    w->alive = 0;
    return 1;
}

intptr_t GetParent(intptr_t h)
{
    Window *w = win(h);
    return w && (w->style & 0x40000000) ? w->parent : 0;
}

/* Screen position of a window's client origin: its own place plus its parents'. */
static void origin(intptr_t h, int *x, int *y)
{
    *x = *y = 0;
    for (Window *w = win(h); w && h != WINBASE; h = w->parent, w = win(h)) { *x += w->x; *y += w->y; }
}

int GetWindowRect(intptr_t h, RECT *r)
{
    Window *w = win(h);
    if (!w || !r) return 0;
    int x, y;
    origin(h, &x, &y);
    r->left = x; r->top = y; r->right = x + w->w; r->bottom = y + w->h;
    return 1;
}

int GetClientRect(intptr_t h, RECT *r)
{
    Window *w = win(h);
    if (!w || !r) return 0;
    r->left = r->top = 0; r->right = w->w; r->bottom = w->h;
    return 1;
}

int ScreenToClient(intptr_t h, POINT *p)
{
    if (!win(h) || !p) return 0;
    int x, y;
    origin(h, &x, &y);
    p->x -= x; p->y -= y;
    return 1;
}

int SetWindowPos(intptr_t h, intptr_t after, int x, int y, int cx, int cy, uint32_t flags)
{
    (void)after;
    Window *w = win(h);
    if (!w) return 0;
    if (!(flags & 0x0002)) { w->x = x; w->y = y; }   /* SWP_NOMOVE */
    if (!(flags & 0x0001)) { w->w = cx; w->h = cy; } /* SWP_NOSIZE */
    return 1;
}

int GetWindowLongW(intptr_t h, int index)
{
    Window *w = win(h);
    if (!w) return 0;
    return index == -16 ? (int)w->style : index == -20 ? (int)w->exstyle : index == -12 ? w->id : 0;
}

intptr_t SetWindowLongW(intptr_t h, int index, intptr_t value)
{
    Window *w = win(h);
    if (!w) return 0;
    intptr_t old = GetWindowLongW(h, index);
    if (index == -16) w->style = (uint32_t)value;
    else if (index == -20) w->exstyle = (uint32_t)value;
    else if (index == -12) w->id = (int)value;
    return old;
}

int GetDlgCtrlID(intptr_t h) { Window *w = win(h); return w ? w->id : 0; }

intptr_t GetDlgItem(intptr_t dlg, int id)
{
    if (!win(dlg)) return 0;
    for (int i = 1; i < nwins; i++)
        if (wins[i].alive && wins[i].parent == dlg && wins[i].id == id) return WINBASE + i;
    return 0;
}

int GetWindowTextLengthW(intptr_t h) { Window *w = win(h); return w ? wlen(w->text) : 0; }

int GetWindowTextW(intptr_t h, wchar *buf, int max)
{
    Window *w = win(h);
    if (!buf || max <= 0) return 0;
    int n = w ? wlen(w->text) : 0;
    if (n > max - 1) n = max - 1;
    if (n) memcpy(buf, w->text, n * sizeof(wchar));
    buf[n] = 0;
    return n;
}

int SetDlgItemTextW(intptr_t dlg, int id, const wchar *text)
{
    Window *w = win(GetDlgItem(dlg, id));
    if (!w) return 0;
    free(w->text);
    w->text = wdup(text);
    return 1;
}

int EnableWindow(intptr_t h, int enable)
{
    Window *w = win(h);
    if (!w) return 0;
    int wasdisabled = (w->style & 0x08000000) != 0; /* WS_DISABLED */
    w->style = enable ? w->style & ~0x08000000u : w->style | 0x08000000u;
    return wasdisabled;
}

intptr_t SendMessageW(intptr_t h, int msg, intptr_t wparam, intptr_t lparam)
{
    Window *w = win(h);
    intptr_t old;
    if (!w) return 0;
    switch (msg) {
    case 0x0030: w->font = wparam; return 0;                         /* WM_SETFONT */
    case 0x0031: return w->font;                                     /* WM_GETFONT */
    case 0x00F0: return w->check;                                    /* BM_GETCHECK */
    case 0x00F1: w->check = wparam; return 0;                        /* BM_SETCHECK */
    case 0x0170: old = w->icon; w->icon = wparam; return old;        /* STM_SETICON */
    case 0x0171: return w->icon;                                     /* STM_GETICON */
    case 0x0418: old = w->tipwidth; w->tipwidth = (int)lparam; return old; /* TTM_SETMAXTIPWIDTH */
    case 0x0432:                                                     /* TTM_ADDTOOLW */
        if (!lparam) return 0;
        free(w->tiptext);
        w->tiptext = wdup(((TOOLINFOW *)lparam)->lpszText);
        return 1;
    }
    return 0;
}

/* ---- user32: cursors, icons, images ---- */
static intptr_t cursor;
intptr_t LoadCursorW(intptr_t inst, intptr_t name) { (void)inst; return name ? newobj(O_CURSOR) : 0; }
intptr_t SetCursor(intptr_t h) { intptr_t old = cursor; cursor = h; return old; }
int DestroyCursor(intptr_t h) { return freeobj(h, O_CURSOR); }
int DestroyIcon(intptr_t h) { return freeobj(h, O_ICON); }
int GetCursorPos(POINT *p) { if (!p) return 0; p->x = p->y = 0; return 1; }

intptr_t LoadImageW(intptr_t inst, const wchar *name, int type, int cx, int cy, uint32_t flags)
{
    (void)cx; (void)cy;
    if (type != 0 && type != 1 && type != 2) return 0;
    if (flags & 0x10) { if (!file_exists(name)) return 0; }  /* LR_LOADFROMFILE */
    else if (!obj(inst, O_MODULE) || inst == this_module) return 0;
    return newobj(type == 0 ? O_BITMAP : type == 1 ? O_ICON : O_CURSOR);
}

/* ---- user32: metrics, monitor, text ---- */
int GetSystemMetrics(int i)
{
    int w, h, x, y;
    screen(&w, &h, &x, &y);
    switch (i) {
    case 0: return w;                  /* SM_CXSCREEN */
    case 1: return h;                  /* SM_CYSCREEN */
    case 2: case 3: case 20: case 21: return 17; /* scroll bars */
    case 4: return 23;                 /* SM_CYCAPTION */
    case 5: case 6: return 1;          /* borders */
    case 7: case 8: return 3;          /* dialog frames */
    case 11: case 12: return 32;       /* icons */
    case 49: case 50: return 16;       /* small icons */
    case 71: case 72: return 15;       /* menu check marks */
    }
    return 0;
}

int SystemParametersInfoW(int action, int param, NONCLIENTMETRICSW *ncm, int ini)
{
    (void)ini;
    if (action != 0x29 || !ncm || param < (int)sizeof *ncm) return 0;
    memset((char *)ncm + 4, 0, sizeof *ncm - 4);
    ncm->iBorderWidth = 1;
    ncm->iScrollWidth = ncm->iScrollHeight = 17;
    ncm->iCaptionWidth = ncm->iCaptionHeight = 22;
    ncm->iSmCaptionWidth = ncm->iSmCaptionHeight = 22;
    ncm->iMenuWidth = ncm->iMenuHeight = 19;
    message_font(&ncm->lfCaptionFont);
    message_font(&ncm->lfSmCaptionFont);
    message_font(&ncm->lfMenuFont);
    message_font(&ncm->lfStatusFont);
    message_font(&ncm->lfMessageFont);
    return 1;
}

intptr_t MonitorFromWindow(intptr_t h, uint32_t flags) { (void)h; (void)flags; return 0x7000; }

int GetMonitorInfoW(intptr_t mon, MONITORINFOEXW *mi)
{
    if (mon != 0x7000 || !mi || mi->cbSize < 40) return 0;
    int w, h, x, y;
    screen(&w, &h, &x, &y);
    mi->rcMonitor.left = x; mi->rcMonitor.top = y;
    mi->rcMonitor.right = x + w; mi->rcMonitor.bottom = y + h;
    mi->rcWork = mi->rcMonitor;
    mi->dwFlags = 1; /* MONITORINFOF_PRIMARY */
    if (mi->cbSize >= sizeof *mi) setw(mi->szDevice, "\\\\.\\DISPLAY1", 32);
    return 1;
}

int EnumDisplaySettingsW(const wchar *device, int mode, DEVMODEW *dm)
{
    char *name = device ? narrow(device) : NULL;
    /* the caller sets dmSize to the structure's size first */
    int ok = dm && dm->dmSize >= sizeof *dm && mode == -1 && (!name || strcmp(name, "\\\\.\\DISPLAY1") == 0);
    free(name);
    if (!ok) return 0;
    int w, h, x, y;
    screen(&w, &h, &x, &y);
    setw(dm->dmDeviceName, "\\\\.\\DISPLAY1", 32);
    dm->dmPositionX = x;
    dm->dmPositionY = y;
    dm->dmBitsPerPel = 32;
    dm->dmPelsWidth = w;
    dm->dmPelsHeight = h;
    dm->dmDisplayFrequency = 60;
    return 1;
}

/* ---- gdi32 ---- */
static intptr_t stock[20];

intptr_t GetStockObject(int i)
{
    if (i < 0 || i >= 20 || i == 9) return 0;
    if (!stock[i]) {
        int type = i <= 5 || i == 18 ? O_BRUSH : i >= 10 && i <= 17 && i != 15 ? O_FONT : O_PEN;
        stock[i] = newobj(type);
        Object *o = obj(stock[i], O_NONE);
        o->stock = 1;
        if (type == O_FONT) {
            message_font(&o->lf);
            o->lf.lfHeight = 16;
            o->lf.lfWeight = 700;
            setw(o->lf.lfFaceName, "System", 32);
        }
    }
    return stock[i];
}

static intptr_t system_font(void) { return GetStockObject(13); }

intptr_t GetSysColorBrush(int i)
{
    static intptr_t sys[31];
    if (i < 0 || i > 30) return 0;
    if (!sys[i]) { sys[i] = newobj(O_BRUSH); objs[sys[i] - OBJBASE].stock = 1; }
    return sys[i];
}

intptr_t CreateSolidBrush(int color) { (void)color; return newobj(O_BRUSH); }
intptr_t CreateHatchBrush(int style, int color) { (void)color; return style >= 0 && style <= 5 ? newobj(O_BRUSH) : 0; }
intptr_t CreatePatternBrush(intptr_t bmp) { return obj(bmp, O_BITMAP) ? newobj(O_BRUSH) : 0; }

intptr_t CreateFontIndirectW(const LOGFONTW *lf)
{
    if (!lf) return 0;
    intptr_t h = newobj(O_FONT);
    if (h) objs[h - OBJBASE].lf = *lf;
    return h;
}

int DeleteObject(intptr_t h)
{
    Object *o = obj(h, O_NONE);
    return o && o->type >= O_FONT && o->type <= O_PEN ? freeobj(h, O_NONE) : 0;
}

static intptr_t newdc(void)
{
    intptr_t h = newobj(O_DC);
    if (h) objs[h - OBJBASE].font = system_font();
    return h;
}

intptr_t GetWindowDC(intptr_t h) { return h == 0 || win(h) ? newdc() : 0; }
intptr_t CreateCompatibleDC(intptr_t dc) { return dc == 0 || obj(dc, O_DC) ? newdc() : 0; }
int ReleaseDC(intptr_t h, intptr_t dc) { (void)h; return freeobj(dc, O_DC); }
int DeleteDC(intptr_t dc) { return freeobj(dc, O_DC); }
int GetDeviceCaps(intptr_t dc, int i) { return obj(dc, O_DC) && (i == 88 || i == 90) ? 96 : 0; }

intptr_t SelectObject(intptr_t dc, intptr_t h)
{
    Object *d = obj(dc, O_DC), *o = obj(h, O_NONE);
    intptr_t old;
    if (!d || !o) return 0;
    intptr_t *slot = o->type == O_FONT ? &d->font : o->type == O_BRUSH ? &d->brush : o->type == O_BITMAP ? &d->bitmap : NULL;
    if (!slot) return 0;
    old = *slot;
    *slot = h;
    return old;
}

/* Text metrics of a font, derived from its height: characters are half as wide as high. */
static void metrics(const LOGFONTW *lf, TEXTMETRICW *tm)
{
    int h = lf->lfHeight < 0 ? -lf->lfHeight : lf->lfHeight;
    if (h == 0) h = 12;
    int leading = lf->lfHeight < 0 ? h / 4 : 0; /* a negative height is the character height */
    memset(tm, 0, sizeof *tm);
    tm->tmHeight = h + leading;
    tm->tmInternalLeading = leading ? leading : h / 8;
    tm->tmAscent = tm->tmHeight * 4 / 5;
    tm->tmDescent = tm->tmHeight - tm->tmAscent;
    tm->tmExternalLeading = h / 8;
    tm->tmAveCharWidth = (h + 1) / 2 + (lf->lfWeight >= 700);
    tm->tmMaxCharWidth = h;
    tm->tmWeight = lf->lfWeight;
    tm->tmDigitizedAspectX = tm->tmDigitizedAspectY = 96;
    tm->tmFirstChar = 32; tm->tmLastChar = 0xFFFC; tm->tmDefaultChar = '?'; tm->tmBreakChar = ' ';
    tm->tmItalic = lf->lfItalic; tm->tmUnderlined = lf->lfUnderline; tm->tmStruckOut = lf->lfStrikeOut;
    tm->tmCharSet = lf->lfCharSet;
}

static int dc_metrics(intptr_t dc, TEXTMETRICW *tm)
{
    Object *d = obj(dc, O_DC), *f;
    if (!d || !(f = obj(d->font, O_FONT))) return 0;
    metrics(&f->lf, tm);
    return 1;
}

int GetTextMetricsW(intptr_t dc, TEXTMETRICW *tm) { return tm && dc_metrics(dc, tm); }

/* DrawText measures with the selected font's average character width and line height; with
 * DT_CALCRECT it sets the rectangle to the text's extent. Lines break at newlines (unless
 * DT_SINGLELINE) and, under DT_WORDBREAK, at spaces where a line would pass the width. */
int DrawTextW(intptr_t dc, const wchar *text, int count, RECT *r, uint32_t fmt)
{
    TEXTMETRICW tm;
    if (!r || !text || !dc_metrics(dc, &tm)) return 0;
    if (count < 0) count = wlen(text);
    int cw = tm.tmAveCharWidth, lh = tm.tmHeight + ((fmt & 0x200) ? tm.tmExternalLeading : 0);
    int limit = r->right - r->left, widest = 0, lines = 0, i = 0;
    int single = fmt & 0x20, wrap = (fmt & 0x10) && !single, tab = (fmt & 0x40) ? 8 : 1;
    for (;;) {
        int end = i, line = 0, p = i;
        while (end < count && (single || text[end] != '\n')) end++;
        while (p < end) {
            int spaces = 0, word = 0;
            for (; p < end && text[p] == ' '; p++) spaces++;
            for (; p < end && text[p] != ' '; p++) word += text[p] == '\t' ? tab : text[p] != '\r';
            if (wrap && line > 0 && word > 0 && (line + spaces + word) * cw > limit) {
                if (line > widest) widest = line;
                lines++;
                line = word;
            } else line += spaces + word;
        }
        if (line > widest) widest = line;
        lines++;
        if (end >= count) break;
        i = end + 1;
    }
    if (fmt & 0x400) { /* DT_CALCRECT */
        r->right = r->left + widest * cw;
        r->bottom = r->top + lines * lh;
    }
    return lines * lh;
}

/* ---- shell32 ---- */
intptr_t ExtractIconW(intptr_t inst, const wchar *file, int index)
{
    (void)inst;
    return index >= 0 && file_exists(file) ? newobj(O_ICON) : 0;
}

intptr_t SHGetFileInfoW(const wchar *path, uint32_t attrs, SHFILEINFOW *info, uint32_t size, uint32_t flags)
{
    (void)attrs;
    if (!path || !info || size < sizeof *info || (!(flags & 0x10) && !file_exists(path))) return 0;
    memset(info, 0, sizeof *info);
    if (flags & 0x100) info->hIcon = newobj(O_ICON); /* SHGFI_ICON */
    if (flags & 0x400) {                               /* SHGFI_TYPENAME: "EXT File" */
        char *p = narrow(path), *dot = strrchr(p, '.'), name[80];
        snprintf(name, sizeof name, "%s File", dot && dot[1] ? dot + 1 : "");
        for (char *c = name; *c; c++) if (*c >= 'a' && *c <= 'z') *c -= 32;
        setw(info->szTypeName, name[0] == ' ' ? "File" : name, 80);
        free(p);
    }
    return 1;
}

intptr_t ShellExecuteW(intptr_t h, const wchar *op, const wchar *file, const wchar *params, const wchar *dir, int show)
{
    (void)h; (void)params; (void)dir; (void)show;
    char *o = narrow(op ? op : (const wchar *)u"open"), *f = narrow(file);
    printf("ShellExecute: %s %s\n", o, f);
    fflush(stdout);
    free(o);
    free(f);
    return 42;
}
