/* Stand-in for Windows' user32.dll (not Windows): Mono loads it as libuser32.dll.so.
 * It holds only the windows of the AutoCAD stand-in (AcadApplication.vb): the main window and
 * the text window, whose children are a "Marin" child of the text window's own class, the
 * command line and the history, in the order GetAuto reads them. The stand-in publishes their
 * texts with SetWindowTextA; they are read back as bytes (Shift-JIS) with WM_GETTEXT. */
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define WM_GETTEXT 0x000D
enum { MAIN = 0x1001, TEXT, MARIN, COMMAND, HISTORY };

typedef int (*EnumProc)(int hWnd, int lParam);

static const char *classes[] = { "AfxMDIFrame", "AfxFrameOrView", "AfxFrameOrView", "Edit", "Edit" };
static char *texts[] = { NULL, NULL, "Marin", NULL, NULL };

static int slot(int hWnd) { return (hWnd >= MAIN && hWnd <= HISTORY) ? hWnd - MAIN : -1; }

static int copy_out(const char *src, char *dst, int max)
{
    int n = src ? (int)strlen(src) : 0;
    if (max <= 0) return 0;
    if (n > max - 1) n = max - 1;
    memcpy(dst, src ? src : "", n);
    dst[n] = 0;
    return n;
}

int EnumWindows(EnumProc proc, int lParam)
{
    for (int h = MAIN; h <= TEXT; h++)
        if (!proc(h, lParam)) break;
    return 1;
}

int EnumChildWindows(int hWndParent, EnumProc proc, int lParam)
{
    if (hWndParent == TEXT)
        for (int h = MARIN; h <= HISTORY; h++)
            if (!proc(h, lParam)) break;
    return 1;
}

int GetClassNameA(int hWnd, char *name, int max)
{
    int i = slot(hWnd);
    return i < 0 ? 0 : copy_out(classes[i], name, max);
}

int SendMessageA(int hWnd, int msg, int wParam, char *lParam)
{
    int i = slot(hWnd);
    return (i < 0 || msg != WM_GETTEXT) ? 0 : copy_out(texts[i], lParam, wParam);
}

int SetWindowTextA(int hWnd, const char *text)
{
    int i = slot(hWnd);
    if (i < 0) return 0;
    if (texts[i] && i != MARIN - MAIN) free(texts[i]);
    texts[i] = strdup(text ? text : "");
    return 1;
}

/* The windows belong to the calling process. */
int GetWindowThreadProcessId(int hWnd, int *processId)
{
    if (processId) *processId = (int)getpid();
    return (int)getpid();
}
