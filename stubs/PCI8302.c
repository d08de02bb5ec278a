/* Stand-in for the PCI8302 card's driver library, which no machine here has.
 * Built into libPCI8302.so, which Mono loads for Lib "PCI8302" (LD_LIBRARY_PATH=stubs).
 * The card is the folder named by PCI8302_CARD: the file "open" exists while the card is
 * open, DI holds the 16 input bytes and DO gets the 16 output bytes, as decimal values. */
#include <stdio.h>
#include <stdlib.h>

#define CHANNELS 16
#define HANDLE ((void *)1)

static int opened;

static void card_path(char *buf, size_t size, const char *name)
{
    snprintf(buf, size, "%s/%s", getenv("PCI8302_CARD"), name);
}

/* One line a call on stderr: the call, its handle, the 16 bytes it passed and its result. */
static void log_call(const char *name, void *hDevice, const unsigned char *bytes, int result)
{
    int i;

    fprintf(stderr, "%s(%ld", name, (long)hDevice);
    for (i = 0; bytes && i < CHANNELS; i++)
        fprintf(stderr, i ? " %d" : ", [%d", bytes[i]);
    fprintf(stderr, "%s) = %d\n", bytes ? "]" : "", result);
}

static int is_open(void *hDevice)
{
    return opened && hDevice == HANDLE;
}

void *PCI8302_CreateDevice(int DeviceLgcID)
{
    const char *card = getenv("PCI8302_CARD");
    char path[4096];
    FILE *f;
    void *result = (void *)-1;

    if (card && DeviceLgcID == 0) {
        /* Fails too when the card folder is missing or is not a folder. */
        card_path(path, sizeof path, "open");
        f = fopen(path, "w");
        if (f) {
            fclose(f);
            opened = 1;
            result = HANDLE;
        }
    }
    fprintf(stderr, "PCI8302_CreateDevice(%d) = %ld\n", DeviceLgcID, (long)result);
    return result;
}

int PCI8302_GetDeviceDI(void *hDevice, unsigned char *bDISts)
{
    char path[4096];
    FILE *f = NULL;
    int i, value, result = is_open(hDevice);

    if (result) {
        card_path(path, sizeof path, "DI");
        f = fopen(path, "r");
        result = f != NULL;
    }
    for (i = 0; result && i < CHANNELS; i++) {
        result = fscanf(f, "%d", &value) == 1;
        if (result)
            bDISts[i] = (unsigned char)value;
    }
    if (f)
        fclose(f);
    log_call("PCI8302_GetDeviceDI", hDevice, bDISts, result);
    return result;
}

int PCI8302_SetDeviceDO(void *hDevice, unsigned char *bDOSts)
{
    char path[4096];
    FILE *f = NULL;
    int i, result = is_open(hDevice);

    if (result) {
        card_path(path, sizeof path, "DO");
        f = fopen(path, "w");
        result = f != NULL;
    }
    for (i = 0; result && i < CHANNELS; i++)
        fprintf(f, i < CHANNELS - 1 ? "%d " : "%d\n", bDOSts[i]);
    if (f)
        result = fclose(f) == 0;
    log_call("PCI8302_SetDeviceDO", hDevice, bDOSts, result);
    return result;
}

int PCI8302_ReleaseDevice(void *hDevice)
{
    char path[4096];
    int result = is_open(hDevice);

    if (result) {
        card_path(path, sizeof path, "open");
        remove(path);
        opened = 0;
    }
    log_call("PCI8302_ReleaseDevice", hDevice, NULL, result);
    return result;
}
