/* Stand-in for the camera vendor's native library snccore.dll (camera handles and their network
   settings) and for the sncw* CGI wrapper functions that work on those handles. Only the calls a
   camera needs to be opened and closed are here. */
#include <string.h>
#include "sdk.h"

static struct { int used; int opened; NETINFO net; } cams[MAX_HANDLES];

int callalioOpenCameraHandle(void) { CLAIM_HANDLE(cams); }

void callalioCloseCameraHandle(int h)
{
    if (VALID_HANDLE(cams, h)) { memset(&cams[h - 1], 0, sizeof cams[0]); }
}

int snccSetNetwork(int h, const NETINFO *net)
{
    if (!VALID_HANDLE(cams, h)) return SNCERR_INVALID_HANDLE;
    if (net == NULL || net->CamIpAddr[0] == 0 || net->CamPort == 0) return SNCERR_INVALID_PARAMETER;
    cams[h - 1].net = *net;
    return SNCERR_NOERROR;
}

/* A camera opens on a handle whose network has been set. */
int sncwOpenCamera(int h)
{
    if (!VALID_HANDLE(cams, h)) return SNCERR_INVALID_HANDLE;
    if (cams[h - 1].net.CamIpAddr[0] == 0) return SNCERR_NOT_CONNECTED;
    cams[h - 1].opened = 1;
    return SNCERR_NOERROR;
}

int sncwCloseCamera(int h)
{
    if (!VALID_HANDLE(cams, h)) return SNCERR_INVALID_HANDLE;
    if (!cams[h - 1].opened) return SNCERR_NOT_CONNECTED;
    cams[h - 1].opened = 0;
    return SNCERR_NOERROR;
}
