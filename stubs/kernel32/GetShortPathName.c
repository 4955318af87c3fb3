/* Stand-in for kernel32.dll's GetShortPathName (Windows), reached through the dllmap in
   Dalritia.exe.config and built by Dalritia's build with gcc into libGetShortPathName.so beside
   the program. Linux has no 8.3 short names, so the long path is copied unchanged into the
   caller's buffer. Returns the length copied, or the size needed (terminator included) when the
   buffer is too small, as the Windows call does. */
#include <string.h>

int GetShortPathName(const char *longPath, char *shortPath, int bufferSize)
{
    int length = (int)strlen(longPath);
    if (shortPath == NULL || length >= bufferSize)
        return length + 1;
    memcpy(shortPath, longPath, length + 1);
    return length;
}
