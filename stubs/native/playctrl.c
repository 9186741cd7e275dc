/* Stand-in for the camera maker's player library (PlayCtrl.dll), built as libPlayCtrl.so: only
 * PlayM4_GetJPEG, which clsCCTV calls with a preview handle as the player port. No video stream
 * exists here, so the current picture of a port is the stand-in picture of picture.h. */
#include "picture.h"

int PlayM4_GetJPEG(short nPort, unsigned char *pJpeg, unsigned int nBufSize, unsigned int *pJpegSize)
{
    if (nPort < 0 || pJpeg == NULL || pJpegSize == NULL || nBufSize < PIC_SIZE) return 0;
    make_picture(pJpeg, nPort);
    *pJpegSize = PIC_SIZE;
    return 1;
}
