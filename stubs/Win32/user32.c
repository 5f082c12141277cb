/* Stand-in for the Windows user32.dll functions the programs declare: OpenIcon and SetForegroundWindow (a pointer-sized window handle in, a BOOL out). */
#include <stdint.h>

/* There is no other window to restore or raise here: each call reports success. */
int OpenIcon(intptr_t hwnd)
{
    (void)hwnd;
    return 1;
}

int SetForegroundWindow(intptr_t hwnd)
{
    (void)hwnd;
    return 1;
}
