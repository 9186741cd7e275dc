/* Stand-in for the camera maker's player library (PlayCtrl.dll), built as libPlayCtrl.so: only
 * PlayM4_GetJPEG, which clsCCTV calls with a preview handle as the player port. No video stream
 * exists here, so the current picture of a port is the stand-in picture of picture.h, and there is
 * one only while the port is a live preview of the SDK stand-in: this library is linked to
 * libHCNetSDK.so (found beside it), so the two share that library's preview state. */
#include "picture.h"

int HCNetSDK_Preview_Live(int lRealHandle);

int PlayM4_GetJPEG(short nPort, unsigned char *pJpeg, unsigned int nBufSize, unsigned int *pJpegSize)
{
    if (!HCNetSDK_Preview_Live(nPort) || pJpeg == NULL || pJpegSize == NULL || nBufSize < PIC_SIZE) return 0;
    make_picture(pJpeg, nPort);
    *pJpegSize = PIC_SIZE;
    return 1;
}
