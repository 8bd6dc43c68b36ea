/* Stand-in for the camera vendor's native client library HHNetClient.dll (HHNetInterface.vb in
   Dorrira), and for the one network video server it talks to. There is no network device: the
   server is at HHNET_DEVICE_IP (default 127.0.0.1), listens on LISTEN_PORT and has
   HHNET_DEVICE_CHANNELS channels (default 1), both read from the environment on every call. The
   search reports that server; a picture channel opened on it returns, for each capture, a
   generated test picture (colour bars, turned by the channel number, and a white band that moves
   down at each capture) as a 24-bit BMP. Only the functions the part calls are here. Status codes
   are those of HHNetInterface.HHERR_CODE, messages those of HHMSG_NOTIFY. */
#include <stdlib.h>
#include <string.h>

#define HHERR_SUCCESS 0
#define HHERR_FAILURE 1
#define HHERR_CHANNEL_NOT_EXIST 6
#define HHERR_INVALID_PARAMETER 100
#define HHERR_TIME_OUT 102
#define HHERR_NOT_LINKSERVER 104
#define HHMSG_CONNECT_CLOSE 0
#define HHMSG_PICCHN_CLOSE 13
#define HHMSG_LOGON_SUCCESS 14
#define HHMSG_PICCHN_SUCCESS 18
#define DEVICE_TYPE 0x20 /* DVS_MACHINE_TYPE.HH5201C */
#define WEB_PORT 80
#define LISTEN_PORT 5000
#define MULTI_PORT 6000
#define WIDTH 352
#define HEIGHT 288
#define BMP_SIZE (54 + WIDTH * HEIGHT * 3)
#define MAX_HANDLES 64

typedef int (*MessageNotifyCallback)(unsigned short wParam, unsigned int lParam);
typedef void (*CallbackServerFind)(int nDeviceType, const char *pDeviceName, const char *pIP, unsigned char *macAddr,
    unsigned short wPortWeb, unsigned short wPortListen, const char *pSubMask, const char *pGateway,
    const char *pMultiAddr, const char *pDnsAddr, unsigned short wMultiPort, int nChannelNum, int nFindCount,
    unsigned int dwDeviceID);
typedef int (*PictureCallback)(void *hPictureChn, unsigned char *pPicData, int nPicLen, unsigned int dwClientID, void *pContext);

/* HHNetInterface.HHOPEN_PICTURE_INFO as the marshaller lays it out (natural alignment). */
typedef struct { unsigned int dwClientID; unsigned int nOpenChannel; int protocolType; PictureCallback funcPictureCallback; void *pCallbackContext; } HHOPEN_PICTURE_INFO;

/* One table for logons and picture channels; a handle is the address of its slot. */
typedef struct { int used; char ip[129]; unsigned short port; HHOPEN_PICTURE_INFO info; unsigned int count; unsigned char bmp[BMP_SIZE]; } SLOT;
static SLOT slots[MAX_HANDLES];
static int started;
static MessageNotifyCallback notify;

static const char *device_ip(void) { const char *s = getenv("HHNET_DEVICE_IP"); return s && *s ? s : "127.0.0.1"; }
static int device_channels(void) { const char *s = getenv("HHNET_DEVICE_CHANNELS"); return s && atoi(s) > 0 ? atoi(s) : 1; }
static int reachable(const char *ip, unsigned short port) { return ip && strcmp(ip, device_ip()) == 0 && port == LISTEN_PORT; }
static void message(unsigned short msg, unsigned int param) { if (notify) notify(msg, param); }

static SLOT *claim(const char *ip, unsigned short port)
{
    for (int i = 0; i < MAX_HANDLES; i++)
        if (__sync_bool_compare_and_swap(&slots[i].used, 0, 1)) {
            strncpy(slots[i].ip, ip, sizeof slots[i].ip - 1);
            slots[i].port = port;
            slots[i].count = 0;
            return &slots[i];
        }
    return NULL;
}

static SLOT *slot(void *h)
{
    for (int i = 0; i < MAX_HANDLES; i++)
        if (h == &slots[i] && slots[i].used) return &slots[i];
    return NULL;
}

static int release(void *h)
{
    SLOT *s = slot(h);
    if (!s) return HHERR_INVALID_PARAMETER;
    memset(s, 0, sizeof *s);
    return HHERR_SUCCESS;
}

int HHNET_Startup(void *hNotifyWnd, unsigned int nCommandID, unsigned int dwFrameBufNum, int bReadyRelay, unsigned char bReadyCenter, const char *pLocalAddr)
{
    started = 1;
    return HHERR_SUCCESS;
}

int HHNET_MessageCallback(MessageNotifyCallback pCallback)
{
    notify = pCallback;
    return HHERR_SUCCESS;
}

/* Reports the server to the callback, then returns (the answers of a real search come within nTimeWait ms). */
int HHNET_SearchAllServer(unsigned int nTimeWait, CallbackServerFind fncCallbackServerFind)
{
    unsigned char mac[6] = { 0x02, 0x48, 0x48, 0x00, 0x00, 0x01 };
    if (!started) return HHERR_FAILURE;
    if (!fncCallbackServerFind) return HHERR_INVALID_PARAMETER;
    fncCallbackServerFind(DEVICE_TYPE, "IPCamera", device_ip(), mac, WEB_PORT, LISTEN_PORT, "255.0.0.0", device_ip(),
        "239.0.0.1", device_ip(), MULTI_PORT, device_channels(), 1, 1);
    return HHERR_SUCCESS;
}

int HHNET_LogonServer(const char *pServerIP, unsigned short wServerPort, const char *pDeviceName, const char *pUserName,
    const char *pUserPassword, unsigned int dwClientID, void **hLogonServer, void *hNotifyWindow)
{
    SLOT *s;
    if (!started) return HHERR_FAILURE;
    if (!hLogonServer) return HHERR_INVALID_PARAMETER;
    if (!reachable(pServerIP, wServerPort)) return HHERR_TIME_OUT;
    if (!(s = claim(pServerIP, wServerPort))) return HHERR_FAILURE;
    *hLogonServer = s;
    message(HHMSG_LOGON_SUCCESS, dwClientID);
    return HHERR_SUCCESS;
}

int HHNET_LogoffServer(void *hServer) { return release(hServer); }

int HHNET_OpenPicture(const char *pServerIP, short wServerPort, const char *pDeviceName, const char *pUserName,
    const char *pUserPassword, HHOPEN_PICTURE_INFO pOpenInfo, void **hOpenChannel, void *hNotifyWindow)
{
    SLOT *s;
    if (!started) return HHERR_FAILURE;
    if (!hOpenChannel || !pOpenInfo.funcPictureCallback) return HHERR_INVALID_PARAMETER;
    if (!reachable(pServerIP, (unsigned short)wServerPort)) return HHERR_TIME_OUT;
    if (pOpenInfo.nOpenChannel >= (unsigned int)device_channels()) return HHERR_CHANNEL_NOT_EXIST;
    if (!(s = claim(pServerIP, (unsigned short)wServerPort))) return HHERR_FAILURE;
    s->info = pOpenInfo;
    *hOpenChannel = s;
    message(HHMSG_PICCHN_SUCCESS, pOpenInfo.dwClientID);
    return HHERR_SUCCESS;
}

int HHNET_ClosePicture(void *hOpenPicture) { return release(hOpenPicture); }

static void put32(unsigned char *p, unsigned int v) { p[0] = v; p[1] = v >> 8; p[2] = v >> 16; p[3] = v >> 24; }

/* Takes one picture and hands it to the channel's picture callback. */
int HHNET_CapturePicture(void *hOpenPicture)
{
    static const unsigned char bars[8][3] = { /* B, G, R */
        { 255, 255, 255 }, { 0, 255, 255 }, { 255, 255, 0 }, { 0, 255, 0 }, { 255, 0, 255 }, { 0, 0, 255 }, { 255, 0, 0 }, { 0, 0, 0 } };
    SLOT *s = slot(hOpenPicture);
    unsigned char *p;
    int band;
    if (!s) return HHERR_INVALID_PARAMETER;
    if (!reachable(s->ip, s->port) || s->info.nOpenChannel >= (unsigned int)device_channels()) {
        message(HHMSG_PICCHN_CLOSE, s->info.dwClientID);
        return HHERR_NOT_LINKSERVER;
    }
    p = s->bmp;
    memset(p, 0, 54);
    p[0] = 'B'; p[1] = 'M'; put32(p + 2, BMP_SIZE); put32(p + 10, 54);
    put32(p + 14, 40); put32(p + 18, WIDTH); put32(p + 22, HEIGHT); p[26] = 1; p[28] = 24; put32(p + 34, BMP_SIZE - 54);
    band = (s->count++ * 8) % HEIGHT;
    for (int y = 0; y < HEIGHT; y++) /* rows bottom-up */
        for (int x = 0; x < WIDTH; x++) {
            int top = HEIGHT - 1 - y;
            const unsigned char *c = top >= band && top < band + 8 ? bars[0] : bars[(x * 8 / WIDTH + s->info.nOpenChannel) % 8];
            memcpy(p + 54 + (y * WIDTH + x) * 3, c, 3);
        }
    s->info.funcPictureCallback(s, s->bmp, BMP_SIZE, s->info.dwClientID, s->info.pCallbackContext);
    return HHERR_SUCCESS;
}
