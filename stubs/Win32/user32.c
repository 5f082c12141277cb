/* Stand-in for the Windows user32.dll functions the programs declare: OpenIcon and SetForegroundWindow (window handles typed Long). */
#include <stdint.h>

/* There is no other window to restore or raise here: each call reports success. */
int64_t OpenIcon(int64_t hwnd)
{
    (void)hwnd;
    return 1;
}

int64_t SetForegroundWindow(int64_t hwnd)
{
    (void)hwnd;
    return 1;
}
