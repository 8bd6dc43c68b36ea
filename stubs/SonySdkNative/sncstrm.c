/* Stand-in for the camera vendor's native streaming library sncstrm.dll. There is no camera: once
   started, a handle "receives" a generated test picture (colour bars with a band that moves down
   one step per frame) at FRAME_RATE frames a second, handed out decoded as top-down BGR24 rows
   (width * 3 bytes each). Only the calls that open a stream, read frames and close it are here. */
#include <stdio.h>
#include <string.h>
#include <time.h>
#include "sdk.h"

#define WIDTH 320
#define HEIGHT 240
#define FRAME_RATE 10
#define VIDEOCODEC_JPEG 1

/* Sony.CALLALIO.StreamLib.VIDEOINFO as the marshaller lays it out. */
typedef struct { int Codec; int Width; int Height; } VIDEOCODECINFO;
typedef struct { char CamTim[32]; unsigned short FrmRate; char TimStamp[11]; char CamPos[17]; char AlmEvent[17]; } USERDATA;
typedef struct { unsigned char *pBuf; unsigned int BufLen; VIDEOCODECINFO VideoCodecInfo; USERDATA UserData; unsigned char KeyFrame; } VIDEOINFO;

static struct { int used; int initialized; int started; NETINFO net; struct timespec start; } streams[MAX_HANDLES];

int callalioOpenHandle(void) { CLAIM_HANDLE(streams); }

int callalioCloseHandle(int h)
{
    if (!VALID_HANDLE(streams, h)) return SNCERR_INVALID_HANDLE;
    memset(&streams[h - 1], 0, sizeof streams[0]);
    return SNCERR_NOERROR;
}

int callalioInitialize(int h)
{
    if (!VALID_HANDLE(streams, h)) return SNCERR_INVALID_HANDLE;
    streams[h - 1].initialized = 1;
    return SNCERR_NOERROR;
}

int callalioFinalize(int h)
{
    if (!VALID_HANDLE(streams, h)) return SNCERR_INVALID_HANDLE;
    streams[h - 1].initialized = streams[h - 1].started = 0;
    return SNCERR_NOERROR;
}

int callalioSetNetwork(int h, const NETINFO *net)
{
    if (!VALID_HANDLE(streams, h)) return SNCERR_INVALID_HANDLE;
    if (net == NULL || net->CamIpAddr[0] == 0 || net->CamPort == 0) return SNCERR_INVALID_PARAMETER;
    streams[h - 1].net = *net;
    return SNCERR_NOERROR;
}

int callalioStart(int h)
{
    if (!VALID_HANDLE(streams, h)) return SNCERR_INVALID_HANDLE;
    if (!streams[h - 1].initialized || streams[h - 1].net.CamIpAddr[0] == 0) return SNCERR_NOT_CONNECTED;
    clock_gettime(CLOCK_MONOTONIC, &streams[h - 1].start);
    streams[h - 1].started = 1;
    return SNCERR_NOERROR;
}

int callalioStop(int h)
{
    if (!VALID_HANDLE(streams, h)) return SNCERR_INVALID_HANDLE;
    streams[h - 1].started = 0;
    return SNCERR_NOERROR;
}

/* Copies the current decoded frame into info->pBuf; with too small a buffer it only tells the size. */
int callalioGetCurrentDecVideo(int h, VIDEOINFO *info, unsigned int *written)
{
    static const unsigned char bars[8][3] = { {255,255,255}, {0,255,255}, {255,255,0}, {0,255,0}, {255,0,255}, {0,0,255}, {255,0,0}, {0,0,0} };
    const unsigned int size = WIDTH * HEIGHT * 3;
    struct timespec now;
    time_t wall = time(NULL);
    *written = 0;
    if (!VALID_HANDLE(streams, h)) return SNCERR_INVALID_HANDLE;
    if (!streams[h - 1].started) return SNCERR_NOT_CONNECTED;
    *written = size;
    if (info->pBuf == NULL || info->BufLen < size) return SNCERR_INSUFFICIENT_BUFFER;
    clock_gettime(CLOCK_MONOTONIC, &now);
    unsigned int frame = (unsigned int)((now.tv_sec - streams[h - 1].start.tv_sec) * FRAME_RATE
        + (now.tv_nsec - streams[h - 1].start.tv_nsec) / (1000000000L / FRAME_RATE));
    int band = (frame * 4) % HEIGHT;
    for (int y = 0; y < HEIGHT; y++)
        for (int x = 0; x < WIDTH; x++) {
            unsigned char *p = info->pBuf + (y * WIDTH + x) * 3;
            if (y >= band && y < band + 8) memset(p, 255, 3); else memcpy(p, bars[x * 8 / WIDTH], 3);
        }
    info->VideoCodecInfo.Codec = VIDEOCODEC_JPEG;
    info->VideoCodecInfo.Width = WIDTH;
    info->VideoCodecInfo.Height = HEIGHT;
    memset(&info->UserData, 0, sizeof info->UserData);
    strftime(info->UserData.CamTim, sizeof info->UserData.CamTim, "%Y/%m/%d %H:%M:%S", localtime(&wall));
    info->UserData.FrmRate = FRAME_RATE;
    snprintf(info->UserData.TimStamp, sizeof info->UserData.TimStamp, "%010u", frame);
    info->KeyFrame = 1;
    return SNCERR_NOERROR;
}
