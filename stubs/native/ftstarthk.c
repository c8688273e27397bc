/*
 * Stand-in for FTStartHk.dll, the companion DLL that installs the program's system-wide window
 * message hook and forwards hooked messages to a listener window. A plain stand-in: X has no
 * system-wide message hooks, so none is installed; the call keeps the listener and reports
 * success (0) so the program runs on.
 */
#include "ftwin32.h"

static HWND g_listener;

/* iStart: 1 starts the hook for listener, 0 stops it. */
API short FTStartMsgHook(short iStart, HWND listener)
{
    g_listener = iStart ? listener : 0;
    return 0;
}
