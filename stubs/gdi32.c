/*
 * Stand-in for Windows Gdi32: CreateRoundRectRgn and DeleteObject, as declared
 * by pelmeDex (Efectos.vb), which hands the region to
 * System.Drawing.Region.FromHrgn and then deletes it.
 * Mono's System.Drawing keeps regions as libgdiplus GpRegion handles and
 * FromHrgn copies the GpRegion it is given, so the "HRGN" returned here is a
 * GpRegion built with libgdiplus. Mono maps "Gdi32.dll" to this library
 * through pelmeDex.dll.config. Debian ships no libgdiplus header, so the few
 * functions used are declared here.
 */
#include <stdint.h>
#include <stddef.h>

typedef int GpStatus;
typedef struct GpPath GpPath;
typedef struct GpRegion GpRegion;
typedef struct {
    uint32_t GdiplusVersion;
    void *DebugEventCallback;
    int SuppressBackgroundThread;
    int SuppressExternalCodecs;
} GdiplusStartupInput;

enum { Ok = 0, GdiplusNotInitialized = 18, FillModeAlternate = 0 };

GpStatus GdiplusStartup(uintptr_t *token, const GdiplusStartupInput *input, void *output);
GpStatus GdipCreatePath(int fillMode, GpPath **path);
GpStatus GdipAddPathArc(GpPath *path, float x, float y, float width, float height,
                        float startAngle, float sweepAngle);
GpStatus GdipAddPathRectangle(GpPath *path, float x, float y, float width, float height);
GpStatus GdipClosePathFigure(GpPath *path);
GpStatus GdipCreateRegionPath(GpPath *path, GpRegion **region);
GpStatus GdipDeletePath(GpPath *path);
GpStatus GdipDeleteRegion(GpRegion *region);

/* Region of the rectangle (left, top)-(right, bottom), right and bottom
   excluded, with corners rounded by ellipses ew wide and eh high; NULL on
   failure, as Windows. */
void *CreateRoundRectRgn(int left, int top, int right, int bottom, int ew, int eh)
{
    GpPath *path = NULL;
    GpRegion *region = NULL;
    GpStatus st;
    float x, y, w, h;
    int t;

    if (left > right) { t = left; left = right; right = t; }
    if (top > bottom) { t = top; top = bottom; bottom = t; }
    if (ew < 0) ew = -ew;
    if (eh < 0) eh = -eh;
    if (ew > right - left) ew = right - left;
    if (eh > bottom - top) eh = bottom - top;

    st = GdipCreatePath(FillModeAlternate, &path);
    if (st == GdiplusNotInitialized) {  /* called before System.Drawing started libgdiplus */
        GdiplusStartupInput in = { 1, NULL, 0, 0 };
        uintptr_t token;
        GdiplusStartup(&token, &in, NULL);
        st = GdipCreatePath(FillModeAlternate, &path);
    }
    if (st != Ok)
        return NULL;

    x = left; y = top; w = right - left; h = bottom - top;
    if (ew < 2 || eh < 2) {
        GdipAddPathRectangle(path, x, y, w, h);
    } else {
        GdipAddPathArc(path, x, y, ew, eh, 180, 90);
        GdipAddPathArc(path, x + w - ew, y, ew, eh, 270, 90);
        GdipAddPathArc(path, x + w - ew, y + h - eh, ew, eh, 0, 90);
        GdipAddPathArc(path, x, y + h - eh, ew, eh, 90, 90);
        GdipClosePathFigure(path);
    }
    if (GdipCreateRegionPath(path, &region) != Ok)
        region = NULL;
    GdipDeletePath(path);
    return region;
}

/* Frees a region made by CreateRoundRectRgn (the only objects handed out
   here); nonzero on success, as Windows. */
int DeleteObject(void *object)
{
    return object != NULL && GdipDeleteRegion(object) == Ok;
}
