/*
 * STAND-IN, not the real thing: a small native library that Mono loads in place of the Windows
 * DLLs setupapi.dll, user32.dll, kernel32.dll and winusb.dll (as libsetupapi.so, libuser32.so,
 * libkernel32.so and libwinusb.so, all links to this one library, so they share its state).
 * It exports only the functions that DeviceManagement.vb and WinUSB/WinUsbDevice.vb call and plays
 * one attached LED controller behind WinUSB: it keeps what it is sent in memory and gives it back.
 * Every request and the LED colour it shows are printed on stderr.
 * Set WINUSB_STUB_NO_DEVICE=1 before the start and it reports no controller.
 */
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;
typedef struct { int32_t cbSize; GUID guid; int32_t flags; void *reserved; } SP_DEVICE_INTERFACE_DATA;
typedef struct { uint8_t bLength, bDescriptorType, bInterfaceNumber, bAlternateSetting, bNumEndpoints,
                 bInterfaceClass, bInterfaceSubClass, bInterfaceProtocol, iInterface; } USB_INTERFACE_DESCRIPTOR;
typedef struct { int32_t pipeType; uint8_t pipeId; uint16_t maxPacketSize; uint8_t interval; } WINUSB_PIPE_INFORMATION;
typedef struct __attribute__((packed)) { uint8_t requestType, request; uint16_t value, index, length; } WINUSB_SETUP_PACKET;

static const GUID controllerGuid = {0x144FA205, 0x6F9D, 0x4B19, {0xB5, 0x28, 0x72, 0x6D, 0x1A, 0xAC, 0xB9, 0x73}};
static const char devicePath[] = "\\\\?\\usb#vid_0000&pid_0000#stub#{144fa205-6f9d-4b19-b528-726d1aacb973}";
#define DEVICE_HANDLE ((void *)0x1001)
#define WINUSB_HANDLE ((void *)0x2002)
#define BULK_OUT 0x01
#define BULK_IN 0x81
#define STEP_SIZE 16
#define STEP_MAX 4096
#define LOOP_SIZE 60

enum { NONE, STEPS, LOOPS, VERSION };

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static uint8_t steps[STEP_MAX * STEP_SIZE];
static int stepCount;
static int writeFirst, writeCount;
static uint8_t loops[LOOP_SIZE];
static int loopsSet;
static uint8_t offsetRGB[3];
static int level = 128, gamma = 22, frequency = 15;
static int simulateMode;
static int pendingWrite = NONE, pendingRead = NONE;

static int present(void) {
    const char *none = getenv("WINUSB_STUB_NO_DEVICE");
    return !(none && *none && strcmp(none, "0"));
}

/* ---- setupapi ---- */
void *SetupDiGetClassDevs(const GUID *guid, void *enumerator, void *hwnd, int flags) {
    return (void *)0x3003;
}

int SetupDiEnumDeviceInterfaces(void *set, void *devInfo, const GUID *guid, int index, SP_DEVICE_INTERFACE_DATA *data) {
    if (index != 0 || !present() || memcmp(guid, &controllerGuid, sizeof(GUID))) return 0;
    data->guid = controllerGuid;
    data->flags = 1;
    return 1;
}

int SetupDiGetDeviceInterfaceDetail(void *set, SP_DEVICE_INTERFACE_DATA *data, uint8_t *detail, int size, int *required, void *devInfo) {
    int need = 4 + (int)sizeof devicePath;
    if (required) *required = need;
    if (!detail || size < need) return 0;
    memcpy(detail + 4, devicePath, sizeof devicePath);
    return 1;
}

int SetupDiDestroyDeviceInfoList(void *set) { return 1; }

/* ---- user32 ---- */
void *RegisterDeviceNotification(void *hwnd, void *filter, int flags) { return (void *)0x4004; }
int UnregisterDeviceNotification(void *handle) { return 1; }

/* ---- kernel32 ---- */
void *CreateFile(const char *name, uint32_t access, uint32_t share, void *security, uint32_t disposition, uint32_t flags, void *templ) {
    if (present() && name && strcmp(name, devicePath) == 0) {
        fprintf(stderr, "[controller] opened %s\n", name);
        return DEVICE_HANDLE;
    }
    return (void *)-1;
}

int CloseHandle(void *handle) { return 1; }

/* ---- winusb ---- */
int WinUsb_Initialize(void *device, void **iface) {
    if (device != DEVICE_HANDLE) return 0;
    *iface = WINUSB_HANDLE;
    return 1;
}

int WinUsb_Free(void *iface) { return 1; }

int WinUsb_QueryInterfaceSettings(void *iface, uint8_t alt, USB_INTERFACE_DESCRIPTOR *desc) {
    memset(desc, 0, sizeof *desc);
    desc->bLength = sizeof *desc;
    desc->bDescriptorType = 4;
    desc->bNumEndpoints = 2;
    desc->bInterfaceClass = 0xFF;
    return iface == WINUSB_HANDLE;
}

int WinUsb_QueryPipe(void *iface, uint8_t alt, uint8_t index, WINUSB_PIPE_INFORMATION *info) {
    if (iface != WINUSB_HANDLE || index > 1) return 0;
    info->pipeType = 2; /* bulk */
    info->pipeId = index == 0 ? BULK_OUT : BULK_IN;
    info->maxPacketSize = 64;
    info->interval = 0;
    return 1;
}

static void put16le(uint8_t *p, int v) { p[0] = v & 0xFF; p[1] = (v >> 8) & 0xFF; }
static void put16be(uint8_t *p, int v) { p[0] = (v >> 8) & 0xFF; p[1] = v & 0xFF; }

static int vendorOut(uint8_t req, uint16_t value, uint16_t index) {
    switch (req) {
    case 'V': pendingRead = VERSION; break;
    case 'L':
        if (value == 0) {
            fprintf(stderr, "[controller] upload finished: %d cues stored\n", stepCount);
            pendingWrite = NONE;
        } else {
            if (value == 1) stepCount = 0;
            writeFirst = value - 1;
            writeCount = index;
            pendingWrite = STEPS;
        }
        break;
    case 'o':
        offsetRGB[0] = value & 0xFF; offsetRGB[1] = value >> 8; offsetRGB[2] = index & 0xFF;
        fprintf(stderr, "[controller] colour offset R=%d G=%d B=%d\n", offsetRGB[0], offsetRGB[1], offsetRGB[2]);
        break;
    case 'P': pendingWrite = LOOPS; break;
    case 'R': pendingRead = STEPS; break;
    case 'l': pendingRead = LOOPS; break;
    case 'p':
        level = value; gamma = index >> 8; frequency = index & 0xFF;
        fprintf(stderr, "[controller] parameters level=%d gamma=%d frequency=%d\n", level, gamma, frequency);
        break;
    case '1': case 'E':
        simulateMode = req == '1';
        fprintf(stderr, "[controller] always-simulate %s\n", simulateMode ? "on" : "off");
        break;
    default: return 0;
    }
    return 1;
}

static int vendorIn(uint8_t req, uint8_t *buf, unsigned len) {
    uint8_t reply[8] = {0};
    switch (req) {
    case 1:
        put16le(reply + 2, stepCount ? 1 : 0);
        put16le(reply + 4, stepCount);
        break;
    case 2: break;
    case 3: memcpy(reply + 2, offsetRGB, 3); break;
    case 4:
        put16be(reply + 1, level); put16be(reply + 3, gamma); put16be(reply + 5, frequency);
        break;
    default: return 0;
    }
    memcpy(buf, reply, len < sizeof reply ? len : sizeof reply);
    return 1;
}

int WinUsb_ControlTransfer(void *iface, WINUSB_SETUP_PACKET setup, uint8_t *buf, uint32_t len, uint32_t *transferred, void *overlapped) {
    int ok;
    if (iface != WINUSB_HANDLE || !present()) return 0;
    pthread_mutex_lock(&lock);
    fprintf(stderr, "[controller] %s request 0x%02X '%c' value=%u index=%u length=%u\n",
            setup.requestType & 0x80 ? "read" : "vendor", setup.request,
            setup.request >= 0x20 && setup.request < 0x7F ? setup.request : '.', setup.value, setup.index, len);
    ok = setup.requestType & 0x80 ? vendorIn(setup.request, buf, len) : vendorOut(setup.request, setup.value, setup.index);
    if (transferred) *transferred = setup.requestType & 0x80 ? len : 0;
    pthread_mutex_unlock(&lock);
    return ok;
}

int WinUsb_WritePipe(void *iface, uint8_t pipe, const uint8_t *buf, uint32_t len, uint32_t *transferred, void *overlapped) {
    int ok = 1;
    if (iface != WINUSB_HANDLE || pipe != BULK_OUT || !present()) return 0;
    pthread_mutex_lock(&lock);
    fprintf(stderr, "[controller] bulk write %u bytes\n", len);
    if (pendingWrite == STEPS && len == (uint32_t)writeCount * STEP_SIZE && writeFirst + writeCount <= STEP_MAX) {
        memcpy(steps + writeFirst * STEP_SIZE, buf, len);
        if (writeFirst + writeCount > stepCount) stepCount = writeFirst + writeCount;
        fprintf(stderr, "[controller] cues %d..%d stored\n", writeFirst, writeFirst + writeCount - 1);
        pendingWrite = NONE;
    } else if (pendingWrite == LOOPS && len == LOOP_SIZE) {
        memcpy(loops, buf, LOOP_SIZE);
        loopsSet = 1;
        fprintf(stderr, "[controller] loop table stored\n");
        pendingWrite = NONE;
    } else if (len == 10 && buf[0] == 0x4F) {
        fprintf(stderr, "[controller] LED colour R=%d G=%d B=%d%s\n", buf[1], buf[2], buf[3], simulateMode ? "" : " (simulate off)");
    } else {
        ok = 0;
    }
    if (transferred) *transferred = ok ? len : 0;
    pthread_mutex_unlock(&lock);
    return ok;
}

int WinUsb_ReadPipe(void *iface, uint8_t pipe, uint8_t *buf, uint32_t len, uint32_t *transferred, void *overlapped) {
    uint32_t n = 0;
    if (iface != WINUSB_HANDLE || pipe != BULK_IN || !present()) return 0;
    pthread_mutex_lock(&lock);
    memset(buf, 0, len);
    if (pendingRead == VERSION) {
        uint8_t version[10] = {1, 0, 3, 0};
        n = len < 10 ? len : 10;
        memcpy(buf, version, n);
    } else if (pendingRead == STEPS) {
        n = (uint32_t)stepCount * STEP_SIZE;
        if (n > len) n = len;
        memcpy(buf, steps, n);
    } else if (pendingRead == LOOPS) {
        if (!loopsSet) memset(loops, 0xFF, LOOP_SIZE);
        n = len < LOOP_SIZE ? len : LOOP_SIZE;
        memcpy(buf, loops, n);
    }
    fprintf(stderr, "[controller] bulk read %u of %u bytes\n", n, len);
    pendingRead = NONE;
    if (transferred) *transferred = n;
    pthread_mutex_unlock(&lock);
    return n > 0;
}
