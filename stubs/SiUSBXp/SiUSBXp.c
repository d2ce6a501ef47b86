/* Stand-in for SiUSBXp.dll, the USB driver DLL, and for the A/C analyzers behind it. Neither
 * the Windows DLL nor the device can be had here.
 *
 * The plugged-in analyzers are named by the environment variable SIUSBXP_DEVICES: a list of
 * files separated by ':', one analyzer each. An analyzer's product string is its file's name,
 * and the file's bytes are what it sends when its LIGHT button is held. The stand-in cannot
 * see the button, so it takes the first look at the receive queue after the device is opened
 * as the moment the analyzer sends. Only the functions that the program calls are here, with
 * the signatures and return codes declared in src/modFileTransfer.vb. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define SI_SUCCESS 0x00
#define SI_DEVICE_NOT_FOUND 0xFF
#define SI_INVALID_HANDLE 0x01
#define SI_DEVICE_IO_FAILED 0x08
#define SI_QUEUE_NO_OVERRUN 0x00
#define SI_QUEUE_READY 0x02
#define SI_MAX_DEVICE_STRLEN 256
#define HANDLE 1

static unsigned char *data; /* the open analyzer's file, or NULL while none is open */
static int size, received, read_pos;

/* Copies the path of analyzer number dev into path; returns 0 when there is no such analyzer. */
static int device_path(int dev, char *path, size_t room)
{
    const char *list = getenv("SIUSBXP_DEVICES");
    if (list == NULL || *list == '\0' || dev < 0)
        return 0;
    for (; dev > 0; dev--) {
        list = strchr(list, ':');
        if (list == NULL)
            return 0;
        list++;
    }
    size_t len = strcspn(list, ":");
    if (len >= room)
        len = room - 1;
    memcpy(path, list, len);
    path[len] = '\0';
    return 1;
}

/* The analyzer sends its whole file at the first look after it is opened. */
static void analyzer_sends(void)
{
    if (received == 0)
        received = size;
}

short SI_GetNumDevices(int *lpwdNumDevices)
{
    char path[4096];
    int n = 0;
    while (device_path(n, path, sizeof path))
        n++;
    *lpwdNumDevices = n;
    return n > 0 ? SI_SUCCESS : SI_DEVICE_NOT_FOUND;
}

short SI_GetProductString(int dwDeviceNum, unsigned char *lpvDeviceString, int dwFlags)
{
    char path[4096];
    if (!device_path(dwDeviceNum, path, sizeof path))
        return SI_DEVICE_NOT_FOUND;
    const char *name = strrchr(path, '/') ? strrchr(path, '/') + 1 : path;
    snprintf((char *)lpvDeviceString, SI_MAX_DEVICE_STRLEN, "%.255s", name);
    return SI_SUCCESS;
}

short SI_Open(int dwDevice, int *cyHandle)
{
    char path[4096];
    if (!device_path(dwDevice, path, sizeof path))
        return SI_DEVICE_NOT_FOUND;
    FILE *f = fopen(path, "rb");
    if (f == NULL)
        return SI_DEVICE_IO_FAILED;
    fseek(f, 0, SEEK_END);
    long length = ftell(f);
    rewind(f);
    unsigned char *bytes = malloc(length > 0 ? length : 1);
    size_t got = length >= 0 && bytes != NULL ? fread(bytes, 1, length, f) : 0;
    fclose(f);
    if (length < 0 || bytes == NULL || got != (size_t)length) {
        free(bytes);
        return SI_DEVICE_IO_FAILED;
    }
    free(data);
    data = bytes;
    size = length;
    received = read_pos = 0;
    *cyHandle = HANDLE;
    return SI_SUCCESS;
}

short SI_Close(int cyHandle)
{
    if (data == NULL || cyHandle != HANDLE)
        return SI_INVALID_HANDLE;
    free(data);
    data = NULL;
    return SI_SUCCESS;
}

short SI_SetTimeouts(int dwReadTimeout, int dwWriteTimeout)
{
    return SI_SUCCESS;
}

short SI_SetBaudRate(int cyHandle, int Baud_rate)
{
    return data != NULL && cyHandle == HANDLE ? SI_SUCCESS : SI_INVALID_HANDLE;
}

/* Drops what has been received and not yet read when Flush_Rx is set; nothing is ever waiting
 * to be sent. */
short SI_FlushBuffers(int cyHandle, unsigned char Flush_tx, unsigned char Flush_Rx)
{
    if (data == NULL || cyHandle != HANDLE)
        return SI_INVALID_HANDLE;
    if (Flush_Rx)
        read_pos = received;
    return SI_SUCCESS;
}

short SI_CheckRXQueue(int cyHandle, int *lpdwNumBytesInQueue, int *lpdwQueueStatus)
{
    if (data == NULL || cyHandle != HANDLE)
        return SI_INVALID_HANDLE;
    analyzer_sends();
    *lpdwNumBytesInQueue = received - read_pos;
    *lpdwQueueStatus = received > read_pos ? SI_QUEUE_READY : SI_QUEUE_NO_OVERRUN;
    return SI_SUCCESS;
}

short SI_Read(int cyHandle, unsigned char *lpBuffer, int dwBytesToRead, int *lpdwBytesReturned,
              int lpOverlapped)
{
    if (data == NULL || cyHandle != HANDLE)
        return SI_INVALID_HANDLE;
    analyzer_sends();
    int n = received - read_pos < dwBytesToRead ? received - read_pos : dwBytesToRead;
    memcpy(lpBuffer, data + read_pos, n);
    read_pos += n;
    *lpdwBytesReturned = n;
    return SI_SUCCESS;
}
