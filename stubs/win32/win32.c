/* Stand-in for the Windows DLLs kernel32, shell32 and user32 under Mono (mapped by agentx's
   App.config). Only what agentx calls: CreateFile, DeviceIoControl (FSCTL_CREATE_OR_GET_OBJECT_ID),
   the Ansi SHGetFileInfo (SHGFI_ICON) and DestroyIcon. A file's object ID here is its device and
   inode numbers, which stay the same across a rename or a move within the volume, as an NTFS
   object ID does. */
#include <stdint.h>
#include <string.h>
#include <sys/stat.h>

#define INVALID_HANDLE_VALUE ((void *)(intptr_t)-1)
#define FSCTL_CREATE_OR_GET_OBJECT_ID 0x900C0
#define SHGFI_ICON 0x100
#define SHGFI_SMALLICON 0x1
#define PIXEL_FORMAT_32BPP_ARGB 0x26200A

/* A handle is a slot that holds the file's identity; no file descriptor stays open. */
typedef struct { uint64_t dev, ino; } file_id;
static file_id slots[1024];
static unsigned next_slot;

typedef struct {
    void *hIcon;
    int iIcon;
    int dwAttributes;
    char szDisplayName[260];
    char szTypeName[80];
} shfileinfo;

int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, void *scan0, void **bitmap);
int GdipCreateHICONFromBitmap(void *bitmap, void **hicon);
int GdipDisposeImage(void *image);

void *CreateFile(const char *path, uint32_t access, uint32_t share, void *security,
                 uint32_t disposition, uint32_t flags, void *template_file)
{
    struct stat st;
    if (path == NULL || stat(path, &st) != 0)
        return INVALID_HANDLE_VALUE;
    file_id *slot = &slots[next_slot++ % 1024];
    slot->dev = (uint64_t)st.st_dev;
    slot->ino = (uint64_t)st.st_ino;
    return slot;
}

int DeviceIoControl(void *handle, uint32_t code, void *in, uint32_t in_size, void *out,
                    uint32_t out_size, uint32_t *returned, void *overlapped)
{
    if (handle == NULL || handle == INVALID_HANDLE_VALUE || code != FSCTL_CREATE_OR_GET_OBJECT_ID
        || out == NULL || out_size < 16)
        return 0;
    memcpy(out, handle, 16);
    if (returned != NULL)
        *returned = 16;
    return 1;
}

void *SHGetFileInfo(const char *path, uint32_t attributes, shfileinfo *info, uint32_t size, uint32_t flags)
{
    struct stat st;
    void *bitmap = NULL;
    if (path == NULL || stat(path, &st) != 0)
        return NULL;
    if (flags & SHGFI_ICON) {
        int px = (flags & SHGFI_SMALLICON) ? 16 : 32;
        if (GdipCreateBitmapFromScan0(px, px, 0, PIXEL_FORMAT_32BPP_ARGB, NULL, &bitmap) != 0)
            return NULL;
        GdipCreateHICONFromBitmap(bitmap, &info->hIcon);
        GdipDisposeImage(bitmap);
    }
    return (void *)1;
}

/* libgdiplus's icon handle is a GDI+ bitmap. */
int DestroyIcon(void *icon)
{
    return icon != NULL && GdipDisposeImage(icon) == 0;
}
