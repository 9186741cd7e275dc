/* The picture that the camera stand-ins (hcnetsdk.c, playctrl.c) hand out for a capture: the
 * plainest image file that the callers read with Image.FromStream, a 24-bit BMP of one colour that
 * follows the preview handle, so each camera's picture can be told apart. */
#include <string.h>

#define PIC_W 64
#define PIC_H 48
#define PIC_SIZE (54 + PIC_W * PIC_H * 3)

static void put32(unsigned char *p, unsigned int v) { p[0] = v; p[1] = v >> 8; p[2] = v >> 16; p[3] = v >> 24; }

/* Fills buf (PIC_SIZE bytes) with the picture of preview handle h. */
static void make_picture(unsigned char *buf, int h)
{
    unsigned char *px = buf + 54;
    int i;
    memset(buf, 0, 54);
    buf[0] = 'B'; buf[1] = 'M';
    put32(buf + 2, PIC_SIZE);
    put32(buf + 10, 54);             /* pixel data offset */
    put32(buf + 14, 40);             /* BITMAPINFOHEADER */
    put32(buf + 18, PIC_W);
    put32(buf + 22, PIC_H);
    buf[26] = 1;                     /* planes */
    buf[28] = 24;                    /* bits per pixel; rows of 64 * 3 bytes need no padding */
    put32(buf + 34, PIC_W * PIC_H * 3);
    for (i = 0; i < PIC_W * PIC_H; i++) {  /* blue, green, red */
        px[i * 3] = 200;
        px[i * 3 + 1] = 100;
        px[i * 3 + 2] = (unsigned char)(40 + 50 * h);
    }
}
