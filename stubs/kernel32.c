/* Stand-in for kernel32's RtlMoveMemory (Windows only), joined in by Mono's dllmap
 * (src/App.config); GraphicsHelper.MoveMemory declares it. Like the real one it copies length
 * bytes from source to destination, overlapping ranges included; a length of 0 or less copies
 * nothing. */
#include <string.h>
void RtlMoveMemory(void *destination, const void *source, int length) {
    if (length > 0) memmove(destination, source, (size_t)length);
}
