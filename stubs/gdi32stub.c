/*
 * Stand-in for the few Windows gdi32.dll and user32.dll functions that Form6.CopyToBpp calls
 * (GetDC, ReleaseDC, CreateCompatibleDC, DeleteDC, SelectObject, CreateDIBSection, BitBlt,
 * DeleteObject), for Mono on Linux, where Windows DLLs are not to be had. PictureCapture.exe.config
 * maps both DLLs here (stubs/dllmap.config).
 *
 * Under Mono an HBITMAP from Bitmap.GetHbitmap is a libgdiplus bitmap, and Bitmap.FromHbitmap
 * clones the libgdiplus bitmap it is given, so the bitmaps here are libgdiplus bitmaps too.
 * A DC is a small record of what SelectObject put in it.
 */
#include <stdint.h>
#include <stdlib.h>

typedef int GpStatus; /* 0 is Ok */
typedef void GpBitmap;
typedef struct { uint32_t flags, count, entries[256]; } ColorPalette;
GpStatus GdipCreateBitmapFromScan0(int width, int height, int stride, int format, uint8_t *scan0, GpBitmap **bitmap);
GpStatus GdipSetImagePalette(GpBitmap *image, const ColorPalette *palette);
GpStatus GdipBitmapGetPixel(GpBitmap *bitmap, int x, int y, uint32_t *argb);
GpStatus GdipDisposeImage(GpBitmap *image);

#define SRCCOPY 0xCC0020
#define PixelFormat1bppIndexed 0x30101
#define PixelFormat8bppIndexed 0x30803

typedef struct {
    uint32_t biSize;
    int32_t biWidth, biHeight;
    uint16_t biPlanes, biBitCount;
    uint32_t biCompression, biSizeImage;
    int32_t biXPelsPerMeter, biYPelsPerMeter;
    uint32_t biClrUsed, biClrImportant;
    uint32_t cols[256]; /* RGBQUADs: blue in the low byte, then green, then red */
} BITMAPINFO;

/* A DIB section: a libgdiplus bitmap drawn straight from bits (rows top first), and its colour table. */
typedef struct dib {
    GpBitmap *bitmap;
    uint8_t *bits;
    int width, height, stride, bpp;
    ColorPalette palette;
    struct dib *next;
} dib;
static dib *dibs;

typedef struct { void *selected; } dc;

static dib *find_dib(void *bitmap)
{
    dib *d = dibs;
    while (d && d->bitmap != bitmap)
        d = d->next;
    return d;
}

void *GetDC(void *hwnd) { return calloc(1, sizeof(dc)); }
int ReleaseDC(void *hwnd, dc *hdc) { free(hdc); return 1; }
void *CreateCompatibleDC(dc *hdc) { return calloc(1, sizeof(dc)); }
int DeleteDC(dc *hdc) { free(hdc); return 1; }

void *SelectObject(dc *hdc, void *object)
{
    void *previous = hdc->selected;
    hdc->selected = object;
    return previous;
}

void *CreateDIBSection(dc *hdc, const BITMAPINFO *bmi, uint32_t usage, uint8_t **bits, void *section, uint32_t offset)
{
    int bpp = bmi->biBitCount;
    if (bpp != 1 && bpp != 8)
        return NULL;
    dib *d = calloc(1, sizeof(dib));
    d->width = bmi->biWidth;
    d->height = bmi->biHeight;
    d->bpp = bpp;
    d->stride = (d->width * bpp + 31) / 32 * 4;
    d->bits = calloc(d->height, d->stride);
    d->palette.count = bmi->biClrUsed ? bmi->biClrUsed : 1u << bpp;
    for (uint32_t i = 0; i < d->palette.count; i++)
        d->palette.entries[i] = 0xFF000000u | (bmi->cols[i] & 0xFFFFFFu);
    if (GdipCreateBitmapFromScan0(d->width, d->height, d->stride,
                                  bpp == 1 ? PixelFormat1bppIndexed : PixelFormat8bppIndexed,
                                  d->bits, &d->bitmap) != 0) {
        free(d->bits);
        free(d);
        return NULL;
    }
    GdipSetImagePalette(d->bitmap, &d->palette);
    d->next = dibs;
    dibs = d;
    *bits = d->bits;
    return d->bitmap;
}

int DeleteObject(void *object)
{
    for (dib **p = &dibs; *p; p = &(*p)->next) {
        if ((*p)->bitmap == object) {
            dib *d = *p;
            *p = d->next;
            GdipDisposeImage(d->bitmap);
            free(d->bits);
            free(d);
            return 1;
        }
    }
    return GdipDisposeImage(object) == 0;
}

/* SRCCOPY into a DIB section: each source pixel becomes the index of the nearest colour in the
 * DIB's table (least squared RGB distance, the first on a tie). */
int BitBlt(dc *dst, int xDst, int yDst, int w, int h, dc *src, int xSrc, int ySrc, int rop)
{
    dib *d = find_dib(dst->selected);
    if (rop != SRCCOPY || !d || !src->selected)
        return 0;
    for (int y = 0; y < h; y++) {
        for (int x = 0; x < w; x++) {
            int tx = xDst + x, ty = yDst + y;
            uint32_t argb;
            if (tx < 0 || ty < 0 || tx >= d->width || ty >= d->height ||
                GdipBitmapGetPixel(src->selected, xSrc + x, ySrc + y, &argb) != 0)
                continue;
            uint32_t best = 0;
            long best_distance = -1;
            for (uint32_t i = 0; i < d->palette.count; i++) {
                long dr = (long)((argb >> 16) & 255) - ((d->palette.entries[i] >> 16) & 255);
                long dg = (long)((argb >> 8) & 255) - ((d->palette.entries[i] >> 8) & 255);
                long db = (long)(argb & 255) - (d->palette.entries[i] & 255);
                long distance = dr * dr + dg * dg + db * db;
                if (best_distance < 0 || distance < best_distance) {
                    best = i;
                    best_distance = distance;
                }
            }
            uint8_t *row = d->bits + ty * d->stride;
            if (d->bpp == 1)
                row[tx >> 3] = (uint8_t)((row[tx >> 3] & ~(0x80 >> (tx & 7))) | (best << (7 - (tx & 7))));
            else
                row[tx] = (uint8_t)best;
        }
    }
    return 1;
}
