/* Stand-in for Windows' user32.dll, which Fecha_CI calls for HideCaret alone.
   Mono's text boxes draw their own caret, so there is nothing to hide here. */
int HideCaret(int hWnd) { return 1; }
