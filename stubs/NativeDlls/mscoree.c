/* Stand-in for mscoree, the .NET runtime's loader DLL, built as libmscoree.so (Mono loads Declare ... Lib
   "mscoree.dll" under that name). Only GetCORSystemDirectory, which 027 NGenCustInstaller (Installer1.vb)
   calls to find the runtime's folder and the ngen.exe in it. The stand-in runtime's folder is the one
   this library was loaded from; the stand-in ngen.exe (stubs/NGen) is built beside it. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <iconv.h>
#include <limits.h>
#include <stdlib.h>
#include <string.h>

#define S_OK 0
#define E_FAIL ((int)0x80004005)
#define HRESULT_INSUFFICIENT_BUFFER ((int)0x8007007A)

/* The folder, ending with a separator, in UTF-16 (the caller's LPWStr) with its terminating null;
   *length is the number of characters written, the null included, or needed when the buffer is too
   small. */
int GetCORSystemDirectory(unsigned short *buffer, int bufferLength, int *length)
{
    Dl_info info;
    char path[PATH_MAX + 1], *slash, *in;
    unsigned short wide[PATH_MAX + 2];
    char *out = (char *)wide;
    size_t inLeft, outLeft = sizeof wide;
    int chars;
    iconv_t cd;

    if (!dladdr((void *)GetCORSystemDirectory, &info) || !info.dli_fname || !realpath(info.dli_fname, path))
        return E_FAIL;
    slash = strrchr(path, '/');
    slash[1] = '\0';
    in = path;
    inLeft = strlen(path) + 1;
    cd = iconv_open("UTF-16LE", "UTF-8");
    if (cd == (iconv_t)-1)
        return E_FAIL;
    if (iconv(cd, &in, &inLeft, &out, &outLeft) == (size_t)-1) {
        iconv_close(cd);
        return E_FAIL;
    }
    iconv_close(cd);
    chars = (int)((sizeof wide - outLeft) / sizeof wide[0]);
    if (length)
        *length = chars;
    if (!buffer || bufferLength < chars)
        return HRESULT_INSUFFICIENT_BUFFER;
    memcpy(buffer, wide, chars * sizeof wide[0]);
    return S_OK;
}
