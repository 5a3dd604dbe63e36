/*
 * Stand-in for VIC32.DLL, a vendor's Windows imaging library: only the functions that the program
 * calls, written from its callers. Decoding and encoding are done by Debian's stb (libstb).
 * Images live in an imgdes: a buffer of rows (stride bytes each, top row first) of 1, 8, 24 (RGB)
 * or 32 (RGBA) bits per pixel; 1- and 8-bit images index a palette of 256 RGB entries.
 * Every function returns FER_OK (0) or a negative error code.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stb/stb_image.h>
#include <stb/stb_image_write.h>

#define FER_OK 0
#define BAD_OPN -1
#define BAD_FORMAT -2
#define BAD_MEM -3
#define BAD_SIZE -4

typedef struct { unsigned char *ibuff; int width, height, bits, stride; unsigned char *palette; } imgdes;
typedef struct { int width, length, vbitcount; } ImageData;
#pragma pack(push, 2)
typedef struct { int biSize, biWidth, biHeight; short biPlanes, biBitCount; int biCompression, biSizeImage, biXPelsPerMeter, biYPelsPerMeter, biClrUsed, biClrImportant; } BITMAPINFOHEADER;
#pragma pack(pop)

static int has_magic(const char *filename, const unsigned char *magic, size_t n)
{
    unsigned char head[8];
    FILE *f = fopen(filename, "rb");
    if (!f) return BAD_OPN;
    size_t got = fread(head, 1, n, f);
    fclose(f);
    return (got == n && memcmp(head, magic, n) == 0) ? FER_OK : BAD_FORMAT;
}

static int image_info(const char *filename, const unsigned char *magic, size_t n, ImageData *data)
{
    int w, h, comp, res = has_magic(filename, magic, n);
    if (res != FER_OK) return res;
    if (!stbi_info(filename, &w, &h, &comp)) return BAD_FORMAT;
    data->width = w;
    data->length = h;
    data->vbitcount = comp == 1 ? 8 : comp == 3 ? 24 : 32;
    return FER_OK;
}

int jpeginfo(const char *filename, ImageData *data)
{
    return image_info(filename, (const unsigned char *)"\xFF\xD8", 2, data);
}

int pnginfo(const char *filename, ImageData *data)
{
    return image_info(filename, (const unsigned char *)"\x89PNG", 4, data);
}

int bmpinfo(const char *filename, BITMAPINFOHEADER *info)
{
    unsigned char filehead[14];
    FILE *f = fopen(filename, "rb");
    if (!f) return BAD_OPN;
    int ok = fread(filehead, 1, 14, f) == 14 && filehead[0] == 'B' && filehead[1] == 'M'
        && fread(info, 1, sizeof *info, f) == sizeof *info;
    fclose(f);
    return ok ? FER_OK : BAD_FORMAT;
}

int allocimage(imgdes *img, int width, int height, int bits)
{
    memset(img, 0, sizeof *img);
    if (width <= 0 || height <= 0 || (bits != 1 && bits != 8 && bits != 24 && bits != 32)) return BAD_SIZE;
    img->stride = ((width * bits + 31) / 32) * 4;
    img->ibuff = calloc((size_t)img->stride, (size_t)height);
    img->palette = calloc(256, 3);
    if (!img->ibuff || !img->palette) { free(img->ibuff); free(img->palette); memset(img, 0, sizeof *img); return BAD_MEM; }
    img->width = width;
    img->height = height;
    img->bits = bits;
    for (int i = 0; i < 256; i++)
        memset(img->palette + i * 3, bits == 1 ? (i ? 255 : 0) : i, 3);
    return FER_OK;
}

int freeimage(imgdes *img)
{
    free(img->ibuff);
    free(img->palette);
    memset(img, 0, sizeof *img);
    return FER_OK;
}

int copyimgdes(const imgdes *src, imgdes *dst)
{
    *dst = *src;
    return FER_OK;
}

/* Loads any picture stb reads into an 8, 24 or 32 bit image of the same size. */
static int load_stb(const char *filename, imgdes *img)
{
    int w, h, comp, channels = img->bits / 8;
    if (img->bits == 1 || !img->ibuff) return BAD_SIZE;
    unsigned char *pixels = stbi_load(filename, &w, &h, &comp, channels);
    if (!pixels) return BAD_FORMAT; /* each caller has already opened the file */
    if (w != img->width || h != img->height) { stbi_image_free(pixels); return BAD_SIZE; }
    for (int y = 0; y < h; y++)
        memcpy(img->ibuff + (size_t)y * img->stride, pixels + (size_t)y * w * channels, (size_t)w * channels);
    stbi_image_free(pixels);
    return FER_OK;
}

int loadjpg(const char *filename, imgdes *img)
{
    int res = has_magic(filename, (const unsigned char *)"\xFF\xD8", 2);
    return res == FER_OK ? load_stb(filename, img) : res;
}

int loadpng(const char *filename, imgdes *img)
{
    int res = has_magic(filename, (const unsigned char *)"\x89PNG", 4);
    return res == FER_OK ? load_stb(filename, img) : res;
}

/* 1-bit pictures keep their bits and two-colour palette; others go through stb. */
int loadbmp(const char *filename, imgdes *img)
{
    BITMAPINFOHEADER info;
    unsigned char filehead[14], quad[8];
    int res = bmpinfo(filename, &info);
    if (res != FER_OK) return res;
    if (img->bits != 1) return load_stb(filename, img);
    if (info.biBitCount != 1 || info.biCompression != 0 || info.biWidth != img->width || abs(info.biHeight) != img->height) return BAD_SIZE;
    FILE *f = fopen(filename, "rb");
    if (!f) return BAD_OPN;
    int ok = fread(filehead, 1, 14, f) == 14 && fseek(f, 14 + info.biSize, SEEK_SET) == 0 && fread(quad, 1, 8, f) == 8;
    for (int i = 0; ok && i < 2; i++)
        for (int c = 0; c < 3; c++) img->palette[i * 3 + c] = quad[i * 4 + 2 - c];
    long offset = filehead[10] | filehead[11] << 8 | filehead[12] << 16 | (long)filehead[13] << 24;
    ok = ok && fseek(f, offset, SEEK_SET) == 0;
    for (int row = 0; ok && row < img->height; row++)
    {
        int y = info.biHeight > 0 ? img->height - 1 - row : row;
        ok = fread(img->ibuff + (size_t)y * img->stride, 1, (size_t)img->stride, f) == (size_t)img->stride;
    }
    fclose(f);
    return ok ? FER_OK : BAD_FORMAT;
}

int convert1bitto8bit(const imgdes *src, imgdes *dst)
{
    if (src->bits != 1 || dst->bits != 8 || src->width != dst->width || src->height != dst->height) return BAD_SIZE;
    for (int y = 0; y < src->height; y++)
        for (int x = 0; x < src->width; x++)
            dst->ibuff[(size_t)y * dst->stride + x] = (src->ibuff[(size_t)y * src->stride + x / 8] >> (7 - x % 8)) & 1;
    memcpy(dst->palette, src->palette, 6);
    return FER_OK;
}

/* Writes an RGB (or RGBA for 32-bit images) Targa file; comp other than 0 asks for RLE. */
int savetga(const char *filename, const imgdes *img, int comp)
{
    int channels = img->bits == 32 ? 4 : 3;
    if (!img->ibuff) return BAD_SIZE;
    unsigned char *pixels = malloc((size_t)img->width * img->height * channels);
    if (!pixels) return BAD_MEM;
    for (int y = 0; y < img->height; y++)
    {
        const unsigned char *row = img->ibuff + (size_t)y * img->stride;
        unsigned char *out = pixels + (size_t)y * img->width * channels;
        for (int x = 0; x < img->width; x++, out += channels)
        {
            if (img->bits >= 24) memcpy(out, row + x * channels, channels);
            else memcpy(out, img->palette + 3 * (img->bits == 8 ? row[x] : (row[x / 8] >> (7 - x % 8)) & 1), 3);
        }
    }
    stbi_write_tga_with_rle = comp != 0;
    int ok = stbi_write_tga(filename, img->width, img->height, channels, pixels);
    free(pixels);
    return ok ? FER_OK : BAD_OPN;
}
