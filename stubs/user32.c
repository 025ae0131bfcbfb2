/* Stand-in for USER32.DLL's mouse_event (Windows only), joined in by Mono's dllmap
 * (src/App.exe.config). The program sends a left press and release at the cursor only to flush
 * pending clicks before it opens a dialog; there is no Windows input queue here, so it does nothing. */
void mouse_event(int flags, int dx, int dy, int data, int extra) {
    (void)flags; (void)dx; (void)dy; (void)data; (void)extra;
}
