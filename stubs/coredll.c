/* Stand-in for coredll.dll, the phone's system library. Mono loads it as libcoredll.so from the
   program's folder. It holds the calls the message window makes; there is no phone window
   manager here, so each one only answers success. */

int ShowWindow(void *hWnd, int nCmdShow)
{
    (void)hWnd;
    (void)nCmdShow;
    return 1;
}

int SetForegroundWindow(void *hWnd)
{
    (void)hWnd;
    return 1;
}
