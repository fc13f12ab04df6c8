/* Shared by the native stand-ins LSDotNetSupport.c and TridentImgAccl.c (not a DLL of its own): a picture
   scaled bilinearly into the pixel rows of a 24-bit bitmap (bottom-up, blue-green-red, rows padded to 4
   bytes). */
#include <stdint.h>
#include <string.h>

static int bitmap_row_bytes(int width, int depth)
{
    return (width * depth + 31) / 32 * 4;
}

static void bitmap_put32(unsigned char *p, uint32_t v)
{
    p[0] = v; p[1] = v >> 8; p[2] = v >> 16; p[3] = v >> 24;
}

/* The 40-byte BITMAPINFOHEADER of a 24-bit bitmap. */
static void bitmap_info_header(unsigned char *p, int width, int height)
{
    memset(p, 0, 40);
    bitmap_put32(p, 40);
    bitmap_put32(p + 4, (uint32_t)width);
    bitmap_put32(p + 8, (uint32_t)height);
    p[12] = 1;
    p[14] = 24;
    bitmap_put32(p + 20, (uint32_t)bitmap_row_bytes(width, 24) * (uint32_t)height);
    bitmap_put32(p + 24, 2835);
    bitmap_put32(p + 28, 2835);
}

/* Source: width x height pixels of pixelBytes each; row r from the top starts at top + r * rowStep (a
   negative step for bottom-up rows); swapRB when its pixels are red-green-blue. */
static void bitmap_scale(const unsigned char *top, int width, int height, int64_t rowStep, int pixelBytes, int swapRB,
                         unsigned char *rows, int destWidth, int destHeight)
{
    int x, y, c, stride = bitmap_row_bytes(destWidth, 24);
    for (y = 0; y < destHeight; y++) {
        /* Positions in the source in 1/256ths of a pixel. */
        int32_t fy = (int32_t)(((int64_t)y * 2 + 1) * height * 128 / destHeight) - 128;
        int32_t y0, y1, wy;
        const unsigned char *r0, *r1;
        unsigned char *out = rows + (int64_t)(destHeight - 1 - y) * stride;
        if (fy < 0)
            fy = 0;
        y0 = fy >> 8;
        wy = fy & 255;
        y1 = y0 + 1 < height ? y0 + 1 : height - 1;
        r0 = top + y0 * rowStep;
        r1 = top + y1 * rowStep;
        for (x = 0; x < destWidth; x++) {
            int32_t fx = (int32_t)(((int64_t)x * 2 + 1) * width * 128 / destWidth) - 128;
            int32_t x0, x1, wx;
            if (fx < 0)
                fx = 0;
            x0 = (fx >> 8) * pixelBytes;
            wx = fx & 255;
            x1 = (fx >> 8) + 1 < width ? x0 + pixelBytes : x0;
            for (c = 0; c < 3; c++) {
                int32_t upper = r0[x0 + c] * (256 - wx) + r0[x1 + c] * wx;
                int32_t lower = r1[x0 + c] * (256 - wx) + r1[x1 + c] * wx;
                out[x * 3 + (swapRB ? 2 - c : c)] = (unsigned char)((upper * (256 - wy) + lower * wy + 32768) >> 16);
            }
        }
        memset(out + destWidth * 3, 0, stride - destWidth * 3);
    }
}
