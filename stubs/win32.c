/*
 * Stand-in, on Linux, for the parts of Windows' user32.dll and kernel32.dll and of the Scintilla
 * editor's SciLexer.dll that the project calls through P/Invoke. It is not Windows: it keeps a
 * table of windows (class, text, parent, size, a button's pushed state and, for a Scintilla
 * window, the values of the messages that SCI_EDIT sends) and answers from it.
 * stubs.targets builds it as libuser32.so, with libkernel32.so a link to it.
 * Integer parameters are read as int, the low 32 bits of their register; pointers as intptr_t.
 */
#include <stdint.h>
#include <string.h>
#include <strings.h>

#define MAX_WINDOWS 256
#define STYLES 256
#define NAME_LENGTH 64

#define WM_GETTEXT 0x000D
#define WM_GETTEXTLENGTH 0x000E
#define WM_LBUTTONDOWN 0x0201
#define WM_LBUTTONUP 0x0202
#define BM_GETSTATE 0x00F2
#define BM_SETSTATE 0x00F3
#define BST_PUSHED 4
#define GW_HWNDNEXT 2
#define GW_CHILD 5

#define SCI_SETTABWIDTH 2036
#define SCI_STYLESETFORE 2051
#define SCI_STYLESETBACK 2052
#define SCI_STYLESETBOLD 2053
#define SCI_STYLESETITALIC 2054
#define SCI_STYLESETSIZE 2055
#define SCI_STYLESETFONT 2056
#define SCI_SETSELFORE 2067
#define SCI_SETSELBACK 2068
#define SCI_SETCARETFORE 2069
#define SCI_GETTABWIDTH 2121
#define SCI_GETCARETFORE 2138
#define SCI_SETZOOM 2373
#define SCI_GETZOOM 2374
#define SCI_STYLEGETFORE 2481
#define SCI_STYLEGETBACK 2482
#define SCI_STYLEGETBOLD 2483
#define SCI_STYLEGETITALIC 2484
#define SCI_STYLEGETSIZE 2485
#define SCI_STYLEGETFONT 2486
#define SCI_GETELEMENTCOLOUR 2753
#define SC_ELEMENT_SELECTION_TEXT 10
#define SC_ELEMENT_SELECTION_BACK 11
#define OPAQUE 0xFF000000u

typedef struct {
    char className[NAME_LENGTH];
    char text[256];
    int parent;
    int width, height;
    int pushed;
    int fore[STYLES], back[STYLES], bold[STYLES], italic[STYLES], size[STYLES];
    char font[STYLES][NAME_LENGTH];
    int tabWidth, caretFore, zoom;
    unsigned int selectionFore, selectionBack;
} Window;

static Window windows[MAX_WINDOWS];
static int windowCount;
static int sciLexerLoaded;

static Window *find(int hwnd)
{
    return hwnd >= 1 && hwnd <= windowCount ? &windows[hwnd - 1] : NULL;
}

static int isScintilla(const char *className)
{
    return className != NULL && strcasecmp(className, "Scintilla") == 0;
}

static void copy(char *to, const char *from, size_t size)
{
    strncpy(to, from ? from : "", size - 1);
    to[size - 1] = '\0';
}

intptr_t LoadLibraryA(const char *name)
{
    if (name == NULL || strcasecmp(name, "SciLexer.dll") != 0)
        return 0;
    sciLexerLoaded = 1;
    return 1;
}

int CreateWindowExA(int exStyle, const char *className, const char *windowName, int style,
                    int x, int y, int width, int height,
                    intptr_t parent, intptr_t menu, intptr_t instance, intptr_t param)
{
    Window *w;
    if (windowCount == MAX_WINDOWS || (isScintilla(className) && !sciLexerLoaded))
        return 0;
    w = &windows[windowCount++];
    memset(w, 0, sizeof *w);
    copy(w->className, className, sizeof w->className);
    copy(w->text, windowName, sizeof w->text);
    w->parent = (int)parent;
    w->width = width;
    w->height = height;
    return windowCount;
}

/* Children in creation order; a parent need not be in the table. */
int GetWindow(int hwnd, int command)
{
    Window *w = find(hwnd);
    int from, parent, i;
    if (command == GW_CHILD) {
        from = 0;
        parent = hwnd;
    } else if (command == GW_HWNDNEXT && w != NULL) {
        from = hwnd;
        parent = w->parent;
    } else {
        return 0;
    }
    for (i = from; i < windowCount; i++)
        if (windows[i].parent == parent)
            return i + 1;
    return 0;
}

int MoveWindow(int hwnd, int x, int y, int width, int height, int repaint)
{
    Window *w = find(hwnd);
    if (w == NULL)
        return 0;
    w->width = width;
    w->height = height;
    return 1;
}

static intptr_t scintillaMessage(Window *w, int message, int wParam, intptr_t lParam)
{
    int style = wParam;
    int value = (int)lParam;
    int styleMessage = (message >= SCI_STYLESETFORE && message <= SCI_STYLESETFONT)
                       || (message >= SCI_STYLEGETFORE && message <= SCI_STYLEGETFONT);
    if (styleMessage && (style < 0 || style >= STYLES))
        return 0;
    switch (message) {
    case SCI_STYLESETFORE: w->fore[style] = value; return 0;
    case SCI_STYLESETBACK: w->back[style] = value; return 0;
    case SCI_STYLESETBOLD: w->bold[style] = value != 0; return 0;
    case SCI_STYLESETITALIC: w->italic[style] = value != 0; return 0;
    case SCI_STYLESETSIZE: w->size[style] = value; return 0;
    case SCI_STYLESETFONT: copy(w->font[style], (const char *)lParam, NAME_LENGTH); return 0;
    case SCI_STYLEGETFORE: return w->fore[style];
    case SCI_STYLEGETBACK: return w->back[style];
    case SCI_STYLEGETBOLD: return w->bold[style];
    case SCI_STYLEGETITALIC: return w->italic[style];
    case SCI_STYLEGETSIZE: return w->size[style];
    case SCI_STYLEGETFONT:
        if (lParam != 0)
            strcpy((char *)lParam, w->font[style]);
        return (intptr_t)strlen(w->font[style]);
    case SCI_SETTABWIDTH: w->tabWidth = wParam; return 0;
    case SCI_GETTABWIDTH: return w->tabWidth;
    case SCI_SETCARETFORE: w->caretFore = wParam; return 0;
    case SCI_GETCARETFORE: return w->caretFore;
    case SCI_SETZOOM: w->zoom = wParam; return 0;
    case SCI_GETZOOM: return w->zoom;
    case SCI_SETSELFORE: w->selectionFore = wParam ? OPAQUE | (unsigned int)value : 0; return 0;
    case SCI_SETSELBACK: w->selectionBack = wParam ? OPAQUE | (unsigned int)value : 0; return 0;
    case SCI_GETELEMENTCOLOUR:
        if (wParam == SC_ELEMENT_SELECTION_TEXT)
            return (int)w->selectionFore;
        if (wParam == SC_ELEMENT_SELECTION_BACK)
            return (int)w->selectionBack;
        return 0;
    }
    return 0;
}

intptr_t SendMessageA(int hwnd, int message, int wParam, intptr_t lParam)
{
    Window *w = find(hwnd);
    if (w == NULL)
        return 0;
    switch (message) {
    case WM_GETTEXTLENGTH:
        return (intptr_t)strlen(w->text);
    case WM_GETTEXT:
        if (wParam <= 0 || lParam == 0)
            return 0;
        copy((char *)lParam, w->text, (size_t)wParam);
        return (intptr_t)strlen((char *)lParam);
    case WM_LBUTTONDOWN: w->pushed = 1; return 0;
    case WM_LBUTTONUP: w->pushed = 0; return 0;
    case BM_SETSTATE: w->pushed = wParam != 0; return 0;
    case BM_GETSTATE: return w->pushed ? BST_PUSHED : 0;
    }
    return isScintilla(w->className) ? scintillaMessage(w, message, wParam, lParam) : 0;
}
