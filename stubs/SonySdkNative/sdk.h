/* Stand-in for the camera vendor's native SDK (snccore.dll, sncstrm.dll): what both libraries share.
   Status codes are those of Sony.CALLALIO.CommonDef.CALLALIO_ERROR in stubs/Sony.CALLALIO.CommonDef. */
#define SNCERR_NOERROR 0
#define SNCERR_INVALID_HANDLE 1
#define SNCERR_INVALID_PARAMETER 2
#define SNCERR_INSUFFICIENT_BUFFER 3
#define SNCERR_NOT_CONNECTED 4
#define MAX_HANDLES 64

/* Sony.CALLALIO.Core.NETINFO as the marshaller lays it out (ANSI strings, one-byte bools). */
typedef struct {
    char CamIpAddr[256]; int CamIpVersion; unsigned short CamPort; unsigned char ProxyFunc;
    char ProxyIpAddr[256]; int ProxyIpVersion; unsigned short ProxyPort; unsigned char AuthenticationFunc;
    char User[17]; char Password[17];
} NETINFO;

/* Claims a free slot of a handle table (1-based handles), -1 when all are taken. */
#define CLAIM_HANDLE(table) \
    for (int i = 0; i < MAX_HANDLES; i++) { if (__sync_bool_compare_and_swap(&table[i].used, 0, 1)) return i + 1; } \
    return -1
#define VALID_HANDLE(table, h) ((h) >= 1 && (h) <= MAX_HANDLES && table[(h) - 1].used)
