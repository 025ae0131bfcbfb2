/* Stand-in for the Windows sound library stools.dll (not available here), joined in by Mono's
 * dllmap (src/App.exe.config). There is no sound device: it plays nothing, but it keeps each
 * buffer's state, so STNumPlaying answers truly: a looped buffer plays until it is stopped, a
 * single play ends at once. Only the functions that src/SoundToolsNative.vb declares and the
 * program calls are here. Return values follow SoundToolsNative.SoundResult. */
#define MAXBUF 1024
enum { OK = 0, NOT_INIT = -1, BAD_HANDLE = -2 };
static int inited;
static struct { int loaded, playing, volume; } buf[MAXBUF];

static int check(int b) {
    if (!inited) return NOT_INIT;
    return (b < 0 || b >= MAXBUF) ? BAD_HANDLE : OK;
}
int STInit(int window, int flags) { (void)window; (void)flags; inited = 1; return OK; }
int STEnd(void) {
    for (int i = 0; i < MAXBUF; i++) buf[i].loaded = buf[i].playing = 0;
    inited = 0;
    return OK;
}
static int load(int b) {
    int r = check(b);
    if (r == OK) { buf[b].loaded = 1; buf[b].playing = 0; buf[b].volume = 100; }
    return r;
}
int STReadBytes(int b, const unsigned char *data, int size) { (void)data; (void)size; return load(b); }
int STReadOggBytes(int b, const unsigned char *data, int size, int flags) { (void)data; (void)size; (void)flags; return load(b); }
int STLoop(int b) {
    int r = check(b);
    if (r == OK && buf[b].loaded) buf[b].playing = 1;
    return r == OK && !buf[b].loaded ? BAD_HANDLE : r;
}
int STPlayEx(int b, int volume, int pan, int pitch) {
    (void)volume; (void)pan; (void)pitch;
    int r = check(b);  /* a single play has nothing to play on, so it is over at once */
    return r == OK && !buf[b].loaded ? BAD_HANDLE : r;
}
int STStop(int b, int mode) { (void)mode; int r = check(b); if (r == OK) buf[b].playing = 0; return r; }
int STSetVolume(int b, int volume) { int r = check(b); if (r == OK) buf[b].volume = volume; return r; }
int STNumPlaying(int b) { return check(b) == OK ? buf[b].playing : 0; }
