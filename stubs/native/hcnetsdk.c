/* Stand-in for the DVR / IP camera maker's network SDK (HCNetSDK.dll), built as libHCNetSDK.so,
 * where Mono looks for "HCNetSDK.dll": only the entry points that clsCCTV calls. The DVR and the
 * cameras are devices that can't be had here. A login connects by TCP to the address and port
 * given and reaches only this machine (127.0.0.0/8), where a listener stands for the device; any
 * other address, or no listener, fails with error 7 and nothing is sent. Each login holds its
 * connection under its own user ID, each preview gets a handle, and a capture writes the stand-in
 * picture (picture.h) at the path exactly as given. A live preview plays on a player port of its
 * own (NET_DVR_GetRealPlayerIndex); the player stand-in (playctrl.c) asks HCNetSDK_Port_Preview
 * which preview a port plays. Errors use the SDK's numbers, read through NET_DVR_GetLastError. */
#include <stdio.h>
#include <unistd.h>
#include <arpa/inet.h>
#include <sys/socket.h>
#include "picture.h"

#define ERR_NOINIT 3
#define ERR_CONNECT 7
#define ERR_PARAMETER 17
#define ERR_CREATEFILE 34
#define ERR_SOCKET 44
#define ERR_MAXLINK 46
#define ERR_USERNOTEXIST 47
#define ERR_MAXUSERNUM 52
#define MAX_USERS 32
#define MAX_PLAYS 64
#define PORT_BASE 100                /* preview handle h plays on player port h + PORT_BASE */

typedef struct {                     /* clsCCTV.NET_DVR_DEVICEINFO_V30 */
    unsigned char sSerialNumber[48];
    unsigned char byFields[12];
    unsigned char byRes1[24];
} DEVICEINFO_V30;

typedef struct {                     /* clsCCTV.NET_DVR_CLIENTINFO */
    int lChannel;
    int lLinkMode;
    void *hPlayWnd;
    char *sMultiCastIP;
} CLIENTINFO;

static int inited, last_error;
static int user_sock[MAX_USERS];     /* connection + 1 of each user ID; 0 when free */
static int play_user[MAX_PLAYS];     /* user ID + 1 of each preview handle; 0 when free */

static int fail(int err, int result) { last_error = err; return result; }
static int user_ok(int id) { return id >= 0 && id < MAX_USERS && user_sock[id]; }
static int play_ok(int h) { return h >= 0 && h < MAX_PLAYS && play_user[h]; }

/* Not the SDK's: the preview that player port nPort plays, while neither StopRealPlay nor Cleanup
 * has ended it; else -1. */
int HCNetSDK_Port_Preview(int nPort) { return play_ok(nPort - PORT_BASE) ? nPort - PORT_BASE : -1; }

int NET_DVR_Init(void) { inited = 1; last_error = 0; return 1; }
int NET_DVR_GetLastError(void) { return last_error; }

int NET_DVR_Cleanup(void)
{
    int i;
    if (!inited) return fail(ERR_NOINIT, 0);
    for (i = 0; i < MAX_USERS; i++)
        if (user_sock[i]) { close(user_sock[i] - 1); user_sock[i] = 0; }
    memset(play_user, 0, sizeof play_user);
    inited = 0;
    return fail(0, 1);
}

int NET_DVR_Login_V30(const char *sDVRIP, int wDVRPort, const char *sUserName, const char *sPassword,
                      DEVICEINFO_V30 *lpDeviceInfo)
{
    struct sockaddr_in addr;
    int id, s;
    if (!inited) return fail(ERR_NOINIT, -1);
    if (!sDVRIP || !sUserName || !sPassword || !lpDeviceInfo) return fail(ERR_PARAMETER, -1);
    memset(&addr, 0, sizeof addr);
    addr.sin_family = AF_INET;
    addr.sin_port = htons((unsigned short)wDVRPort);
    if (inet_pton(AF_INET, sDVRIP, &addr.sin_addr) != 1 || (ntohl(addr.sin_addr.s_addr) >> 24) != 127)
        return fail(ERR_CONNECT, -1);
    for (id = 0; id < MAX_USERS && user_sock[id]; id++) ;
    if (id == MAX_USERS) return fail(ERR_MAXUSERNUM, -1);
    s = socket(AF_INET, SOCK_STREAM, 0);
    if (s < 0) return fail(ERR_SOCKET, -1);
    if (connect(s, (struct sockaddr *)&addr, sizeof addr) != 0) { close(s); return fail(ERR_CONNECT, -1); }
    user_sock[id] = s + 1;
    memset(lpDeviceInfo, 0, sizeof *lpDeviceInfo);
    return fail(0, id);
}

int NET_DVR_Logout_V30(int lUserID)
{
    if (!inited) return fail(ERR_NOINIT, 0);
    if (!user_ok(lUserID)) return fail(ERR_USERNOTEXIST, 0);
    close(user_sock[lUserID] - 1);
    user_sock[lUserID] = 0;
    return fail(0, 1);
}

int NET_DVR_RealPlay_V30(int lUserID, CLIENTINFO *lpClientInfo, void *fRealDataCallBack, void *pUser, int bBlocked)
{
    int h;
    (void)fRealDataCallBack; (void)pUser; (void)bBlocked;
    if (!inited) return fail(ERR_NOINIT, -1);
    if (!user_ok(lUserID)) return fail(ERR_USERNOTEXIST, -1);
    if (!lpClientInfo) return fail(ERR_PARAMETER, -1);
    for (h = 0; h < MAX_PLAYS && play_user[h]; h++) ;
    if (h == MAX_PLAYS) return fail(ERR_MAXLINK, -1);
    play_user[h] = lUserID + 1;
    return fail(0, h);
}

int NET_DVR_GetRealPlayerIndex(int lRealHandle)
{
    if (!inited) return fail(ERR_NOINIT, -1);
    if (!play_ok(lRealHandle)) return fail(ERR_PARAMETER, -1);
    return fail(0, lRealHandle + PORT_BASE);
}

int NET_DVR_StopRealPlay(int lRealHandle)
{
    if (!inited) return fail(ERR_NOINIT, 0);
    if (!play_ok(lRealHandle)) return fail(ERR_PARAMETER, 0);
    play_user[lRealHandle] = 0;
    return fail(0, 1);
}

int NET_DVR_CapturePicture(int lRealHandle, const char *sPicFileName)
{
    unsigned char pic[PIC_SIZE];
    FILE *f;
    size_t n;
    if (!inited) return fail(ERR_NOINIT, 0);
    if (!play_ok(lRealHandle) || !sPicFileName) return fail(ERR_PARAMETER, 0);
    f = fopen(sPicFileName, "wb");
    if (!f) return fail(ERR_CREATEFILE, 0);
    make_picture(pic, lRealHandle);
    n = fwrite(pic, 1, sizeof pic, f);
    if (fclose(f) != 0 || n != sizeof pic) return fail(ERR_CREATEFILE, 0);
    return fail(0, 1);
}
