/* Stands in for SHGetFileInfo of shell32.dll and DestroyIcon of user32.dll, which are Windows only.
   Mono's System.Drawing on Linux takes an icon handle to be a libgdiplus image, so the "icon" is a
   new blank libgdiplus bitmap. Built by stubs.vbproj into libshell32.so; src/App.config maps both
   DLL names to it. */
#include <stddef.h>
#include <unistd.h>

#define SHGFI_SMALLICON 1
#define PIXEL_FORMAT_32BPP_ARGB 0x26200A

int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, void *scan0, void **bitmap);
int GdipDisposeImage(void *image);

/* info points at SHFILEINFO, whose first field is hIcon. */
size_t SHGetFileInfo(const char *path, unsigned attributes, void **info, unsigned size, unsigned flags)
{
    int side = (flags & SHGFI_SMALLICON) ? 16 : 32;
    if (path == NULL || access(path, F_OK) != 0)
        return 0;
    return GdipCreateBitmapFromScan0(side, side, 0, PIXEL_FORMAT_32BPP_ARGB, NULL, info) == 0;
}

int DestroyIcon(void *icon)
{
    return GdipDisposeImage(icon) == 0;
}
