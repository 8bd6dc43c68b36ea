/* Stand-in for the camera vendor's native SDK KMpeg4.dll (declared in ZalvaRel/SDK10000API.vb),
   with only the calls that ZalvaRelIPCamera makes. There is no camera: an interface that is configured,
   connected and streaming hands its image callback a generated picture FRAME_RATE times a second, as
   24-bit BGR pixels in top-down rows of WIDTH * 3 bytes (len = WIDTH * HEIGHT * 3). The picture is a grid
   of coloured tiles seen through a pan/tilt/zoom head, which the URL commands (KSendURLCommand) move:
   MOVE=<direction>,<speed>[,<speed>] until MOVE=STOP, MOVE=HOME, ZOOM=TELE|WIDE,<speed> until ZOOM=STOP,
   PTZ_TOUR_STATE=SCAN|DISABLE (a slow pan), PTZ_PRESET_SET=<n>,<1|0>,...,<name> (stores or clears preset n
   with the head's position), PTZ_PRESET_GO=<n>, PTZ_PRESET_GET (one PTZ_PRESET_GET='<as set>' line per
   preset). Every other parameter is answered NAME='VALUE' when accepted, NAME='ERROR' when not. */
#include <arpa/inet.h>
#include <ctype.h>
#include <pthread.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define WIDTH 352
#define HEIGHT 288
#define FRAME_RATE 10
#define MAX_PRESET 255
#define SDK10000_ERROR_NO_ERROR 0
#define SDK10000_ERROR_BAD_IP_OR_PORT 23
#define SDK10000_ERROR_BAD_PARAMETER 24
#define SDK10000_ERROR_NO_CONNECTION 25

/* SDK10000API.MEDIA_CONNECTION_CONFIG as the marshaller lays it out (468 bytes). */
typedef struct {
    int ContactType;
    unsigned char ChannelNumber, TCPVideoStreamID, RTPVideoTrackNumber, RTPAudioTrackNumber;
    char UniCastIP[16], MultiCastIP[16], PlayFileName[256], UserID[64], Password[64];
    unsigned int RegisterPort, StreamingPort, ControlPort, MultiCastPort, SearchPortC2S, SearchPortS2C, HTTPPort, RTSPPort;
    unsigned int Reserved1, Reserved2;
    unsigned short ConnectTimeOut, EncryptionType;
} MEDIA_CONNECTION_CONFIG;

typedef void (*IMAGE_CALLBACK)(unsigned int userParam, unsigned char *buf, unsigned int len, unsigned int width, unsigned int height);

typedef struct { int used, pan, tilt, zoom; char text[256]; } PRESET;

typedef struct {
    pthread_mutex_t lock;
    pthread_t thread;
    MEDIA_CONNECTION_CONFIG config;
    int configured, connected, streaming;
    IMAGE_CALLBACK callback;
    unsigned int userParam;
    int pan, tilt, zoom, panSpeed, tiltSpeed, zoomSpeed, scan; /* zoom in hundredths: 100 = 1x */
    PRESET presets[MAX_PRESET + 1];
    unsigned char frame[WIDTH * HEIGHT * 3];
} INTERFACE;

void *KOpenInterface(void)
{
    INTERFACE *k = calloc(1, sizeof(INTERFACE));
    pthread_mutex_init(&k->lock, NULL);
    k->zoom = 100;
    return k;
}

unsigned char KSetMediaConfig(INTERFACE *k, const MEDIA_CONNECTION_CONFIG *config)
{
    if (k == NULL || config == NULL) return SDK10000_ERROR_BAD_PARAMETER;
    pthread_mutex_lock(&k->lock);
    k->config = *config;
    k->config.UniCastIP[15] = 0;
    k->configured = 1;
    pthread_mutex_unlock(&k->lock);
    return SDK10000_ERROR_NO_ERROR;
}

/* Succeeds for a configured interface whose camera address is an IPv4 address with an HTTP port. */
unsigned char KConnect(INTERFACE *k)
{
    struct in_addr address;
    if (k == NULL || !k->configured) return SDK10000_ERROR_BAD_PARAMETER;
    if (inet_pton(AF_INET, k->config.UniCastIP, &address) != 1 || k->config.HTTPPort == 0) return SDK10000_ERROR_BAD_IP_OR_PORT;
    k->connected = 1;
    return SDK10000_ERROR_NO_ERROR;
}

void KSetImageCallback(INTERFACE *k, unsigned int userParam, IMAGE_CALLBACK callback)
{
    if (k == NULL) return;
    pthread_mutex_lock(&k->lock);
    k->callback = callback;
    k->userParam = userParam;
    pthread_mutex_unlock(&k->lock);
}

static int clamp(int v, int lo, int hi) { return v < lo ? lo : v > hi ? hi : v; }

/* Moves the head one frame's worth and draws what it sees: tiles of 32 units in the scene. */
static void draw(INTERFACE *k)
{
    k->pan += k->panSpeed * 4 + (k->scan ? 2 : 0);
    k->tilt = clamp(k->tilt + k->tiltSpeed * 4, -2000, 2000);
    k->zoom = clamp(k->zoom + k->zoomSpeed * 5, 100, 1000);
    unsigned char *p = k->frame;
    for (int y = 0; y < HEIGHT; y++)
        for (int x = 0; x < WIDTH; x++, p += 3) {
            int sx = k->pan + (x - WIDTH / 2) * 100 / k->zoom, sy = k->tilt + (y - HEIGHT / 2) * 100 / k->zoom;
            int tx = (sx >= 0 ? sx : sx - 31) / 32, ty = (sy >= 0 ? sy : sy - 31) / 32;
            p[0] = (unsigned char)(tx * 53); p[1] = (unsigned char)(ty * 97); p[2] = ((tx + ty) & 1) ? 220 : 40;
        }
}

static void *stream(void *arg)
{
    INTERFACE *k = arg;
    for (;;) {
        pthread_mutex_lock(&k->lock);
        if (!k->streaming) { pthread_mutex_unlock(&k->lock); return NULL; }
        draw(k);
        IMAGE_CALLBACK callback = k->callback;
        unsigned int userParam = k->userParam;
        pthread_mutex_unlock(&k->lock);
        if (callback != NULL) callback(userParam, k->frame, sizeof k->frame, WIDTH, HEIGHT);
        usleep(1000000 / FRAME_RATE);
    }
}

unsigned char KStartStreaming(INTERFACE *k)
{
    if (k == NULL || !k->connected) return SDK10000_ERROR_NO_CONNECTION;
    if (k->streaming) return SDK10000_ERROR_NO_ERROR;
    k->streaming = 1;
    pthread_create(&k->thread, NULL, stream, k);
    return SDK10000_ERROR_NO_ERROR;
}

void KStopStreaming(INTERFACE *k)
{
    if (k == NULL || !k->streaming) return;
    pthread_mutex_lock(&k->lock);
    k->streaming = 0;
    pthread_mutex_unlock(&k->lock);
    pthread_join(k->thread, NULL);
}

void KDisconnect(INTERFACE *k)
{
    if (k == NULL) return;
    KStopStreaming(k);
    k->connected = 0;
}

void KCloseInterface(INTERFACE *k)
{
    if (k == NULL) return;
    KDisconnect(k);
    pthread_mutex_destroy(&k->lock);
    free(k);
}

/* Applies one NAME[=VALUE] parameter to the head; returns 0 when it is not understood. */
static int apply(INTERFACE *k, const char *name, const char *value, char *reply, size_t size)
{
    int a = 0, b = 0;
    if (strcmp(name, "MOVE") == 0) {
        int dx = strstr(value, "LEFT") ? -1 : strstr(value, "RIGHT") ? 1 : 0;
        int dy = strncmp(value, "UP", 2) == 0 ? -1 : strncmp(value, "DOWN", 4) == 0 ? 1 : 0;
        const char *speeds = strchr(value, ',');
        if (speeds != NULL) sscanf(speeds, ",%d,%d", &a, &b);
        if (strncmp(value, "HOME", 4) == 0) { k->pan = k->tilt = 0; k->zoom = 100; k->panSpeed = k->tiltSpeed = k->zoomSpeed = k->scan = 0; }
        else if (strncmp(value, "STOP", 4) == 0) k->panSpeed = k->tiltSpeed = 0;
        else if (dx == 0 && dy == 0) return 0;
        else { k->panSpeed = dx * a; k->tiltSpeed = dy * (dx != 0 ? b : a); }
    } else if (strcmp(name, "ZOOM") == 0) {
        const char *speed = strchr(value, ',');
        if (speed != NULL) sscanf(speed, ",%d", &a);
        if (strncmp(value, "TELE", 4) == 0) k->zoomSpeed = a;
        else if (strncmp(value, "WIDE", 4) == 0) k->zoomSpeed = -a;
        else if (strncmp(value, "STOP", 4) == 0) k->zoomSpeed = 0;
        else return 0;
    } else if (strcmp(name, "PTZ_TOUR_STATE") == 0) {
        if (strcmp(value, "SCAN") == 0) k->scan = 1;
        else if (strcmp(value, "DISABLE") == 0) k->scan = 0;
        else return 0;
    } else if (strcmp(name, "PTZ_PRESET_SET") == 0) {
        if (sscanf(value, "%d,%d", &a, &b) < 2 || a < 1 || a > MAX_PRESET) return 0;
        PRESET *p = &k->presets[a];
        p->used = b != 0;
        p->pan = k->pan; p->tilt = k->tilt; p->zoom = k->zoom;
        snprintf(p->text, sizeof p->text, "%s", value);
    } else if (strcmp(name, "PTZ_PRESET_GO") == 0) {
        if (sscanf(value, "%d", &a) != 1 || a < 1 || a > MAX_PRESET || !k->presets[a].used) return 0;
        k->pan = k->presets[a].pan; k->tilt = k->presets[a].tilt; k->zoom = k->presets[a].zoom;
        k->panSpeed = k->tiltSpeed = k->zoomSpeed = k->scan = 0;
    } else if (strcmp(name, "PTZ_PRESET_GET") == 0) {
        for (int i = 1; i <= MAX_PRESET; i++)
            if (k->presets[i].used) {
                size_t used = strlen(reply);
                snprintf(reply + used, size - used, "PTZ_PRESET_GET='%s'\n", k->presets[i].text);
            }
        return 1;
    } else if (strcmp(name, "PTZ_TOUR_SCAN") != 0 && strcmp(name, "SAVE_REBOOT") != 0) return 0;
    size_t used = strlen(reply);
    snprintf(reply + used, size - used, "%s='%s'\n", name, value);
    return 1;
}

/* Turns each %XX of a query value back into its byte, in place, as a camera's web server does. */
static void decode(char *value)
{
    char *out = value;
    unsigned int c;
    for (; *value != 0; value++, out++)
        if (value[0] == '%' && isxdigit((unsigned char)value[1]) && isxdigit((unsigned char)value[2]) && sscanf(value + 1, "%2x", &c) == 1) { *out = (char)c; value += 2; }
        else *out = *value;
    *out = 0;
}

/* Runs the parameters after the '?' of a URL command (the whole text when there is none) on the
   interface's camera; the answer goes into result, *resultLen holding its size and then its length. */
void KSendURLCommand(INTERFACE *k, const char *url, unsigned int len, char *result, unsigned int *resultLen)
{
    if (result == NULL || resultLen == NULL || *resultLen == 0) return;
    result[0] = 0;
    if (k == NULL || url == NULL || !k->configured) { *resultLen = 0; return; }
    char *copy = strndup(url, len), *query = strchr(copy, '?'), *rest = NULL;
    char *reply = calloc(1, *resultLen);
    pthread_mutex_lock(&k->lock);
    for (char *item = strtok_r(query != NULL ? query + 1 : copy, "&", &rest); item != NULL; item = strtok_r(NULL, "&", &rest)) {
        char *value = strchr(item, '=');
        if (value != NULL) { *value++ = 0; decode(value); } else value = "";
        if (strcmp(item, "USER") == 0 || strcmp(item, "PWD") == 0) continue;
        if (!apply(k, item, value, reply, *resultLen)) {
            size_t used = strlen(reply);
            snprintf(reply + used, *resultLen - used, "%s='ERROR'\n", item);
        }
    }
    pthread_mutex_unlock(&k->lock);
    snprintf(result, *resultLen, "%s", reply);
    *resultLen = strlen(result);
    free(reply);
    free(copy);
}
