/* Plain stand-in for LSDotNetSupport, the third-party fisheye dewarping engine, built as
   libLSDotNetSupport.so (Mono loads DllImport("LSDotNetSupport.dll") under that name). Only the functions
   that 049 PelreTec's fisheye play path calls (init, FishEyeCam, stopPlayback, the display thread) and
   002 ADMpegVideo's FishEyeCam setter: LS_CreateSourceRecord, LS_Reset, LS_SetCameraIsDome, LS_SetPTZ,
   LS_CalculateSerializedBitmapSize and LS_ProcessBitmap. The dewarping itself is not rebuilt: a source
   record keeps the camera's geometry and view as set, and LS_ProcessBitmap gives the source picture
   scaled to the destination size.
   A serialized bitmap is a bitmap file without its 14-byte file header: a 40-byte BITMAPINFOHEADER and
   the pixel rows, bottom-up, each padded to 4 bytes (the callers strip and rebuild the file header). */
#include "bitmap_scale.h"

#define MAX_RECORDS 1024
#define INFO_HEADER_LEN 40

typedef struct {
    int dome;
    double pan, tilt, zoom;
} SourceRecord;

static SourceRecord records[MAX_RECORDS];
static int recordCount;

static SourceRecord *record(int guid)
{
    return guid >= 0 && guid < MAX_RECORDS && guid < recordCount ? &records[guid] : NULL;
}

/* A new source record; its id, or -1 when no more can be made. */
int LS_CreateSourceRecord(void)
{
    int guid = __sync_fetch_and_add(&recordCount, 1);
    if (guid >= MAX_RECORDS)
        return -1;
    memset(&records[guid], 0, sizeof records[guid]);
    return guid;
}

int LS_Reset(int guid)
{
    SourceRecord *r = record(guid);
    if (!r)
        return 0;
    memset(r, 0, sizeof *r);
    return 1;
}

int LS_SetCameraIsDome(int guid, int dome)
{
    SourceRecord *r = record(guid);
    if (!r)
        return 0;
    r->dome = dome != 0;
    return 1;
}

int LS_SetPTZ(int guid, double pan, double tilt, double zoom, int update)
{
    SourceRecord *r = record(guid);
    (void)update;
    if (!r)
        return 0;
    r->pan = pan;
    r->tilt = tilt;
    r->zoom = zoom;
    return 1;
}

int LS_CalculateSerializedBitmapSize(int width, int height, int depth)
{
    if (width <= 0 || height <= 0 || depth <= 0)
        return 0;
    return INFO_HEADER_LEN + bitmap_row_bytes(width, depth) * height;
}

static int32_t get32(const unsigned char *p) { return (int32_t)(p[0] | p[1] << 8 | p[2] << 16 | (uint32_t)p[3] << 24); }

/* The source picture (24 or 32 bits a pixel, uncompressed) scaled to destWidth x destHeight at 24 bits a
   pixel into dest. The view mode chooses among the engine's dewarped views; there is one view here. */
int LS_ProcessBitmap(int guid, const unsigned char *src, unsigned char *dest, int destWidth, int destHeight, int viewMode)
{
    int32_t headerLen, sw, sh;
    int bpp, stride;
    const unsigned char *pixels;
    (void)viewMode;
    if (!record(guid) || !src || !dest || destWidth <= 0 || destHeight <= 0)
        return 0;
    headerLen = get32(src);
    sw = get32(src + 4);
    sh = get32(src + 8);
    bpp = src[14] | src[15] << 8;
    if (headerLen < INFO_HEADER_LEN || sw <= 0 || sh == 0 || (bpp != 24 && bpp != 32) || get32(src + 16) != 0)
        return 0;
    pixels = src + headerLen;
    stride = bitmap_row_bytes(sw, bpp);
    bitmap_info_header(dest, destWidth, destHeight);
    if (sh < 0)
        bitmap_scale(pixels, sw, -sh, stride, bpp / 8, 0, dest + INFO_HEADER_LEN, destWidth, destHeight);
    else
        bitmap_scale(pixels + (int64_t)(sh - 1) * stride, sw, sh, -(int64_t)stride, bpp / 8, 0, dest + INFO_HEADER_LEN, destWidth, destHeight);
    return 1;
}
