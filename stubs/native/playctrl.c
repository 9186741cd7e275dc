/* Stand-in for the camera maker's player library (PlayCtrl.dll), built as libPlayCtrl.so: only
 * PlayM4_GetJPEG, which clsCCTV calls with the player port of a preview. No video stream exists
 * here, so the current picture of a port is the stand-in picture of picture.h for the preview it
 * plays, and there is one only while the port plays a live preview of the SDK stand-in: this
 * library is linked to libHCNetSDK.so (found beside it), so the two share that library's preview
 * state. */
#include "picture.h"

int HCNetSDK_Port_Preview(int nPort);

int PlayM4_GetJPEG(int nPort, unsigned char *pJpeg, unsigned int nBufSize, unsigned int *pJpegSize)
{
    int h = HCNetSDK_Port_Preview(nPort);
    if (h < 0 || pJpeg == NULL || pJpegSize == NULL || nBufSize < PIC_SIZE) return 0;
    make_picture(pJpeg, h);
    *pJpegSize = PIC_SIZE;
    return 1;
}
