/* Stand-in for TridentImgAccl, the accelerated JPEG decoder, built as libTridentImgAccl.so (Mono loads
   DllImport("TridentImgAccl.dll") under that name). Its one function, JpegToBitmap (declared in 002, 039
   and 049; called by 049 PelreTec's display threads when init's useIpp is set), decodes the JPEG with
   Debian's libjpeg into a 24-bit bitmap file of the destination size, which the callers read with
   Image.FromStream. The caller allocates at least 54 + destWidth * destHeight * 3 bytes (rows padded to
   4 bytes). */
#include <setjmp.h>
#include <stdio.h>
#include <stdlib.h>
#include <jpeglib.h>
#include "bitmap_scale.h"

#define FILE_HEADER_LEN 14
#define INFO_HEADER_LEN 40

struct decode_error {
    struct jpeg_error_mgr mgr;
    jmp_buf back;
};

static void on_error(j_common_ptr cinfo)
{
    longjmp(((struct decode_error *)cinfo->err)->back, 1);
}

/* Writes the bitmap file and sets *bitmapSize to its length in bytes. Returns 1, or 0 when the JPEG
   cannot be decoded or the size is empty (*bitmapSize is then 0). */
int JpegToBitmap(const unsigned char *jpeg, int jpegLen, unsigned char *bitmap, int *bitmapSize, int destWidth, int destHeight)
{
    struct jpeg_decompress_struct cinfo;
    struct decode_error err;
    unsigned char *volatile rgb = NULL;
    uint32_t imageLen = (uint32_t)bitmap_row_bytes(destWidth, 24) * (uint32_t)destHeight;
    unsigned int denom;

    if (bitmapSize)
        *bitmapSize = 0;
    if (!jpeg || jpegLen <= 0 || !bitmap || !bitmapSize || destWidth <= 0 || destHeight <= 0)
        return 0;
    cinfo.err = jpeg_std_error(&err.mgr);
    err.mgr.error_exit = on_error;
    if (setjmp(err.back)) {
        jpeg_destroy_decompress(&cinfo);
        free(rgb);
        return 0;
    }
    jpeg_create_decompress(&cinfo);
    jpeg_mem_src(&cinfo, (unsigned char *)jpeg, (unsigned long)jpegLen);
    jpeg_read_header(&cinfo, TRUE);
    /* libjpeg scales down by 1/2, 1/4 or 1/8 while decoding; the largest step that keeps the picture
       at least as big as the destination. */
    for (denom = 8; denom > 1; denom /= 2)
        if ((cinfo.image_width + denom - 1) / denom >= (unsigned int)destWidth
            && (cinfo.image_height + denom - 1) / denom >= (unsigned int)destHeight)
            break;
    cinfo.scale_num = 1;
    cinfo.scale_denom = denom;
    cinfo.out_color_space = JCS_RGB;
    jpeg_start_decompress(&cinfo);
    rgb = malloc((size_t)cinfo.output_width * cinfo.output_height * 3);
    if (!rgb)
        longjmp(err.back, 1);
    while (cinfo.output_scanline < cinfo.output_height) {
        JSAMPROW row = rgb + (size_t)cinfo.output_scanline * cinfo.output_width * 3;
        jpeg_read_scanlines(&cinfo, &row, 1);
    }
    bitmap_scale(rgb, (int)cinfo.output_width, (int)cinfo.output_height, (int64_t)cinfo.output_width * 3, 3, 1,
                 bitmap + FILE_HEADER_LEN + INFO_HEADER_LEN, destWidth, destHeight);
    jpeg_finish_decompress(&cinfo);
    jpeg_destroy_decompress(&cinfo);
    free(rgb);

    memset(bitmap, 0, FILE_HEADER_LEN);
    bitmap[0] = 'B';
    bitmap[1] = 'M';
    bitmap_put32(bitmap + 2, FILE_HEADER_LEN + INFO_HEADER_LEN + imageLen);
    bitmap_put32(bitmap + 10, FILE_HEADER_LEN + INFO_HEADER_LEN);
    bitmap_info_header(bitmap + FILE_HEADER_LEN, destWidth, destHeight);
    *bitmapSize = (int)(FILE_HEADER_LEN + INFO_HEADER_LEN + imageLen);
    return 1;
}
