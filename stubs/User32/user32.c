/* Stands in for Windows' user32.dll SendMessageA, which garteRix's tree (TreeFor3Hmis.reshTreScrll)
   sends to scroll itself to the left (WM_HSCROLL): under Mono there is no Windows window behind the
   handle, so the message is not processed and 0 is given back, as Windows does for such a message. */
int SendMessageA(int hwnd, int msg, int wParam, const char *lParam)
{
    (void)hwnd; (void)msg; (void)wParam; (void)lParam;
    return 0;
}
