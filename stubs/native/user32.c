/* Stand-in for Windows' user32.dll under Mono: the window calls the program makes report success and change nothing.
   Build: gcc -shared -fPIC -o stubs/native/lib/libuser32.so stubs/native/user32.c */

#include <stdint.h>

/* BOOL AnimateWindow(HWND hWnd, DWORD dwTime, DWORD dwFlags): no animation, reports success. */
int32_t AnimateWindow(void *hWnd, int32_t dwTime, int32_t dwFlags)
{
    (void)hWnd; (void)dwTime; (void)dwFlags;
    return 1;
}

/* HWND GetForegroundWindow(void): no window is known, so NULL. */
void *GetForegroundWindow(void)
{
    return 0;
}

/* BOOL SetForegroundWindow(HWND hWnd): changes nothing, reports success. */
int32_t SetForegroundWindow(void *hWnd)
{
    (void)hWnd;
    return 1;
}

/* HWND GetDesktopWindow(void): a fixed non-NULL token handle. */
void *GetDesktopWindow(void)
{
    return (void *)(intptr_t)1;
}

/* LRESULT SendMessage(HWND, UINT, WPARAM, LPARAM), declared with 32-bit ints by the program: nothing is sent, 0. */
int32_t SendMessage(int32_t hWnd, uint32_t msg, int32_t wp, int32_t lp)
{
    (void)hWnd; (void)msg; (void)wp; (void)lp;
    return 0;
}
