/* Stand-in for the Win32 DLLs user32.dll, shell32.dll and shcore.dll, which Mono on Linux
 * does not have. Built as libuser32.so, libshell32.so and libshcore.so beside the assemblies.
 * Icons are blank 32x32 bitmaps made through libgdiplus, whose icon handles Mono's
 * Icon.FromHandle accepts; X11 has no Win32 hot keys or popup-menu windows. */
#include <dlfcn.h>
#include <stddef.h>
#include <unistd.h>

typedef int (*CreateBitmapFn)(int, int, int, int, void *, void **);
typedef int (*CreateIconFn)(void *, void **);
typedef int (*DisposeFn)(void *);

static void *gdiplus(const char *name)
{
    static void *lib;
    if (!lib) lib = dlopen("libgdiplus.so.0", RTLD_LAZY);
    if (!lib) lib = dlopen("libgdiplus.so", RTLD_LAZY);
    return lib ? dlsym(lib, name) : NULL;
}

static void *blank_icon(void)
{
    CreateBitmapFn create_bitmap = (CreateBitmapFn)gdiplus("GdipCreateBitmapFromScan0");
    CreateIconFn create_icon = (CreateIconFn)gdiplus("GdipCreateHICONFromBitmap");
    DisposeFn dispose = (DisposeFn)gdiplus("GdipDisposeImage");
    void *bitmap = NULL, *icon = NULL;
    if (!create_bitmap || !create_icon || !dispose) return NULL;
    if (create_bitmap(32, 32, 0, 0x26200A /* PixelFormat32bppARGB */, NULL, &bitmap) != 0) return NULL;
    create_icon(bitmap, &icon);
    dispose(bitmap);
    return icon;
}

void *ExtractIcon(void *instance, const char *file, unsigned int index) { return blank_icon(); }

void *ExtractAssociatedIcon(void *instance, const char *path, unsigned short *index) { return blank_icon(); }

unsigned int ExtractIconEx(const char *file, int index, void **large, void **small, unsigned int count)
{
    if (large) *large = blank_icon();
    if (small) *small = blank_icon();
    return 1;
}

int DestroyIcon(void *icon)
{
    DisposeFn dispose = (DisposeFn)gdiplus("GdipDisposeImage");
    return icon && dispose && dispose(icon) == 0;
}

void *MonitorFromWindow(void *window, unsigned int flags) { return (void *)1; }

int GetDpiForMonitor(void *monitor, int type, unsigned int *x, unsigned int *y)
{
    *x = 96;
    *y = 96;
    return 0;
}

int RegisterHotKey(void *window, int id, unsigned int modifiers, unsigned int key) { return 1; }

int UnregisterHotKey(void *window, int id) { return 1; }

void *FindWindow(const char *class_name, const char *window_name) { return NULL; }

unsigned int GetWindowThreadProcessId(void *window, unsigned int *process_id)
{
    if (process_id) *process_id = (unsigned int)getpid();
    return 1;
}

int PostMessage(void *window, unsigned int message, void *wparam, void *lparam) { return 1; }
