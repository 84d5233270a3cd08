/* Stand-in for Windows' user32.dll, built as libuser32.so for Mono on Linux. It holds the one user32
 * function that eSocial's code calls, SetForegroundWindow. Mono's WinForms has no Windows window
 * manager to ask and the caller raises the form itself next (BringToFront), so a window handle
 * gets the Windows answer for the foreground process: nonzero; a null handle fails with 0. */
int SetForegroundWindow(int hwnd)
{
    return hwnd != 0;
}
