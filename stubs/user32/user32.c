/* Stand-in for Windows' user32, which this machine lacks: the calls that DisableStart and
 * clsWinAPI make. There is no taskbar and no Display Properties window here, so nothing is found
 * or moved; each call writes one line naming itself and its arguments to standard error. */
#include <stdio.h>
#include <stdint.h>

typedef struct { int32_t left, top, right, bottom; } RECT;

static const char *text(const char *s) { return s ? s : "NULL"; }

void *FindWindowEx(void *parent, void *childAfter, const char *className, const char *windowName)
{
    fprintf(stderr, "FindWindowEx(%p, %p, %s, %s)\n", parent, childAfter, text(className), text(windowName));
    return NULL;
}

int32_t EnableWindow(void *hWnd, int32_t enable)
{
    fprintf(stderr, "EnableWindow(%p, %d)\n", hWnd, enable);
    return 0;
}

/* The size of the Display Properties preview. */
int32_t GetClientRect(int32_t hWnd, RECT *rect)
{
    rect->left = 0; rect->top = 0; rect->right = 152; rect->bottom = 112;
    fprintf(stderr, "GetClientRect(%d)\n", hWnd);
    return 1;
}

int32_t GetWindowLongA(int32_t hWnd, int32_t index)
{
    fprintf(stderr, "GetWindowLongA(%d, %d)\n", hWnd, index);
    return 0;
}

int32_t SetWindowLongA(int32_t hWnd, int32_t index, int32_t newLong)
{
    fprintf(stderr, "SetWindowLongA(%d, %d, %d)\n", hWnd, index, newLong);
    return 0;
}

int32_t SetParent(int32_t hWndChild, int32_t hWndNewParent)
{
    fprintf(stderr, "SetParent(%d, %d)\n", hWndChild, hWndNewParent);
    return 0;
}

int32_t SetWindowPos(int32_t hWnd, int32_t hWndInsertAfter, int32_t x, int32_t y, int32_t cx, int32_t cy, int32_t flags)
{
    fprintf(stderr, "SetWindowPos(%d, %d, %d, %d, %d, %d, %d)\n", hWnd, hWndInsertAfter, x, y, cx, cy, flags);
    return 1;
}
