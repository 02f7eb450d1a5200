/* Stand-in for Windows' user32.dll together with ScanSnap Home (the host program and its scanner):
 * FindWindow finds ScanSnap Home's main window class, and SendMessage with WM_COPYDATA answers
 * ScanSnap Home's linkage commands SS_NOTIFY (reserve/release control), SS_GETINFO (writes an
 * info INI file) and SS_SCAN. Built as libuser32.so, which Mono finds for "user32.dll" in the
 * app folder or on LD_LIBRARY_PATH. The control state lives in the calling process.
 * The structures are laid out as Win32 and ScanSnapControl.vb declare them (see below). */
#include <stdio.h>
#include <stdint.h>
#include <string.h>
#include <strings.h>

#define WM_COPYDATA   0x004A
#define SS_WND_CLASS  "ScanSnap Manager MainWndClass"
#define SS_HWND       ((intptr_t)0x55AA)  /* the stand-in ScanSnap Home's window handle */
#define NAME_LEN      255

/* Win32's COPYDATASTRUCT: ULONG_PTR dwData, DWORD cbData, PVOID lpData (8 + 4 + 4 padding + 8 on x64). */
typedef struct { uintptr_t dwData; uint32_t cbData; void *lpData; } CopyDataStruct;

#pragma pack(push, 4)
typedef struct { int32_t Mode; char AppName[NAME_LEN]; } SS_NOTIFY;                      /* dwData 2 */
typedef struct { int32_t Mode; char FileName[NAME_LEN]; } SS_GETINFO;                    /* dwData 5 */
typedef struct { int32_t Mode; int32_t ScanningSide; char AppName[NAME_LEN]; } SS_SCAN;  /* dwData 33 */
#pragma pack(pop)

/* ScanSnap Home's result codes used here. */
enum { SS_OK = 0, SS_BAD_APPNAME = 2, SS_RESERVED = 3, SS_NOT_RESERVED = 4, SS_PARAM_ERROR = 5 };

static char holder[NAME_LEN + 1];   /* AppName holding control; "" when free */

/* Copies a fixed-size, NUL-padded byte field into a C string. */
static void field(char *dst, const char *src, size_t n)
{
    size_t len = strnlen(src, n);
    memcpy(dst, src, len);
    dst[len] = 0;
}

intptr_t FindWindow(const char *lpClassName, const char *lpWindowName)
{
    (void)lpWindowName;
    if (lpClassName && strcasecmp(lpClassName, SS_WND_CLASS) == 0) return SS_HWND;
    return 0;
}

static int notify(const SS_NOTIFY *d)
{
    char app[NAME_LEN + 1];
    field(app, d->AppName, NAME_LEN);
    if (!app[0]) return SS_BAD_APPNAME;
    if (d->Mode == 0) {                              /* reserve */
        if (holder[0]) return SS_RESERVED;           /* held already, by this or another app */
        strcpy(holder, app);
        return SS_OK;
    }
    if (d->Mode == 1) {                              /* release */
        if (strcmp(holder, app) != 0) return SS_NOT_RESERVED;
        holder[0] = 0;
        return SS_OK;
    }
    return SS_PARAM_ERROR;
}

static int getinfo(const SS_GETINFO *d)
{
    char path[NAME_LEN + 1], *c;
    FILE *f;
    field(path, d->FileName, NAME_LEN);
    for (c = path; *c; c++) if (*c == '\\') *c = '/';   /* Windows path as the tool builds it */
    if (!path[0] || !(f = fopen(path, "wb"))) return SS_PARAM_ERROR;
    fprintf(f, "[Info]\r\nProduct=ScanSnap Home (stand-in)\r\nVersion=2.5.0.0\r\n"
               "Model=iX1600\r\nConnected=1\r\nReserved=%s\r\n", holder);
    return fclose(f) == 0 ? SS_OK : SS_PARAM_ERROR;
}

static int scan(const SS_SCAN *d)
{
    char app[NAME_LEN + 1];
    field(app, d->AppName, NAME_LEN);
    if (!app[0]) return SS_BAD_APPNAME;
    return holder[0] && strcmp(holder, app) == 0 ? SS_OK : SS_NOT_RESERVED;
}

/* Both SendMessage overloads of ScanSnapControl.vb (lParam IntPtr, and ByRef CopyDataStruct)
 * come here: lParam is the address of the CopyDataStruct for WM_COPYDATA. */
intptr_t SendMessage(intptr_t hWnd, int32_t msg, intptr_t wParam, intptr_t lParam)
{
    const CopyDataStruct *cds = (const CopyDataStruct *)lParam;
    (void)wParam;
    if (hWnd != SS_HWND || msg != WM_COPYDATA || !cds || !cds->lpData) return 0;
    switch (cds->dwData) {
    case 2:
        return cds->cbData >= sizeof(SS_NOTIFY) ? notify(cds->lpData) : SS_PARAM_ERROR;
    case 5:
        return cds->cbData >= sizeof(SS_GETINFO) ? getinfo(cds->lpData) : SS_PARAM_ERROR;
    case 33:
        return cds->cbData >= sizeof(SS_SCAN) ? scan(cds->lpData) : SS_PARAM_ERROR;
    }
    return SS_PARAM_ERROR;                           /* unknown command */
}
