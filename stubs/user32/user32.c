/* Stand-in for user32.dll where Windows is not: the displays, the desktop wallpaper and the cursor
 * calls that WallSlideshow makes. Built into libuser32.so, which Mono loads for "user32.dll".
 *
 * The displays come from the text file that USER32_DISPLAYS names, one line a display:
 *   device name;StateFlags;x,y;width x height in force;modes, each WIDTHxHEIGHTxBITS@HERTZ
 * and a line "wallpaper;file" for the desktop's wallpaper. The file is written back when a mode
 * is stored (CDS_UPDATEREGISTRY) or the wallpaper is set. As in Windows, a DEVMODEA whose dmSize
 * doesn't reach the display fields is refused. */
#include <stddef.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define MAX_DISPLAYS 16
#define MAX_MODES 64
#define ENUM_CURRENT_SETTINGS 0xFFFFFFFFu
#define CDS_UPDATEREGISTRY 1
#define SPI_SETDESKWALLPAPER 20
#define DM_POSITION 0x20
#define DM_BITSPERPEL 0x40000
#define DM_PELSWIDTH 0x80000
#define DM_PELSHEIGHT 0x100000
#define DM_DISPLAYFREQUENCY 0x400000
#define DISP_CHANGE_SUCCESSFUL 0
#define DISP_CHANGE_BADMODE -2
#define DISP_CHANGE_BADPARAM -5

typedef struct {
    char dmDeviceName[32];
    unsigned short dmSpecVersion, dmDriverVersion, dmSize, dmDriverExtra;
    unsigned dmFields;
    int dmPositionX, dmPositionY;
    unsigned dmDisplayOrientation, dmDisplayFixedOutput;
    short dmColor, dmDuplex, dmYResolution, dmTTOption, dmCollate;
    char dmFormName[32];
    unsigned short dmLogPixels;
    unsigned dmBitsPerPel, dmPelsWidth, dmPelsHeight, dmDisplayFlags, dmDisplayFrequency;
    unsigned dmICMMethod, dmICMIntent, dmMediaType, dmDitherType, dmReserved1, dmReserved2;
    unsigned dmPanningWidth, dmPanningHeight;
} DEVMODEA;
_Static_assert(sizeof(DEVMODEA) == 156, "DEVMODEA is 156 bytes");

typedef struct {
    unsigned cb;
    char DeviceName[32];
    char DeviceString[128];
    unsigned StateFlags;
    char DeviceID[128];
    char DeviceKey[128];
} DISPLAY_DEVICEA;

typedef struct { unsigned width, height, bits, hertz; } Mode;

typedef struct {
    char name[32];
    unsigned flags;
    int x, y;
    unsigned width, height;
    int mode_count;
    Mode modes[MAX_MODES];
} Display;

static Display displays[MAX_DISPLAYS];
static int display_count = -1;
static char wallpaper[8192];
static int cursor;

static void load(void) {
    char line[8192];
    FILE *f;
    if (display_count >= 0) return;
    display_count = 0;
    f = getenv("USER32_DISPLAYS") ? fopen(getenv("USER32_DISPLAYS"), "r") : NULL;
    if (!f) return;
    while (fgets(line, sizeof line, f)) {
        Display *d = &displays[display_count];
        int used = 0;
        char *mode;
        line[strcspn(line, "\r\n")] = 0;
        if (strncmp(line, "wallpaper;", 10) == 0) {
            snprintf(wallpaper, sizeof wallpaper, "%s", line + 10);
        } else if (display_count < MAX_DISPLAYS &&
                   sscanf(line, "%31[^;];%x;%d,%d;%ux%u;%n", d->name, &d->flags, &d->x, &d->y,
                          &d->width, &d->height, &used) == 6 && used > 0) {
            d->mode_count = 0;
            for (mode = strtok(line + used, " "); mode && d->mode_count < MAX_MODES; mode = strtok(NULL, " ")) {
                Mode *m = &d->modes[d->mode_count];
                if (sscanf(mode, "%ux%ux%u@%u", &m->width, &m->height, &m->bits, &m->hertz) == 4) d->mode_count++;
            }
            display_count++;
        }
    }
    fclose(f);
}

static void save(void) {
    FILE *f = getenv("USER32_DISPLAYS") ? fopen(getenv("USER32_DISPLAYS"), "w") : NULL;
    int i, j;
    if (!f) return;
    for (i = 0; i < display_count; i++) {
        Display *d = &displays[i];
        fprintf(f, "%s;0x%08X;%d,%d;%ux%u;", d->name, d->flags, d->x, d->y, d->width, d->height);
        for (j = 0; j < d->mode_count; j++)
            fprintf(f, "%s%ux%ux%u@%u", j ? " " : "", d->modes[j].width, d->modes[j].height, d->modes[j].bits, d->modes[j].hertz);
        fputc('\n', f);
    }
    fprintf(f, "wallpaper;%s\n", wallpaper);
    fclose(f);
}

static Display *find(const char *name) {
    int i;
    load();
    for (i = 0; name && i < display_count; i++)
        if (strcmp(displays[i].name, name) == 0) return &displays[i];
    return NULL;
}

#define DEVMODE_TOO_SMALL(dm) ((dm)->dmSize < offsetof(DEVMODEA, dmICMMethod))

/* The first listed mode of this size, or NULL when the display doesn't list it. */
static Mode *find_mode(Display *d, unsigned width, unsigned height) {
    int i;
    for (i = 0; i < d->mode_count; i++)
        if (d->modes[i].width == width && d->modes[i].height == height) return &d->modes[i];
    return NULL;
}

int EnumDisplayDevicesA(const char *device, unsigned index, DISPLAY_DEVICEA *dd, unsigned flags) {
    Display *d;
    (void)flags;
    load();
    if (device || index >= (unsigned)display_count) return 0;
    d = &displays[index];
    snprintf(dd->DeviceName, sizeof dd->DeviceName, "%s", d->name);
    snprintf(dd->DeviceString, sizeof dd->DeviceString, "Stand-in display adapter");
    dd->StateFlags = d->flags;
    snprintf(dd->DeviceID, sizeof dd->DeviceID, "STANDIN\\DISPLAY%u", index);
    snprintf(dd->DeviceKey, sizeof dd->DeviceKey, "\\Registry\\Machine\\System\\CurrentControlSet\\Control\\Video\\%u", index);
    return 1;
}

int EnumDisplaySettingsA(const char *name, unsigned index, DEVMODEA *dm) {
    Display *d = find(name);
    Mode *m;
    if (!d || DEVMODE_TOO_SMALL(dm)) return 0;
    if (index == ENUM_CURRENT_SETTINGS) {
        m = find_mode(d, d->width, d->height);
        dm->dmPositionX = d->x;
        dm->dmPositionY = d->y;
        dm->dmPelsWidth = d->width;
        dm->dmPelsHeight = d->height;
        dm->dmBitsPerPel = m ? m->bits : 32;
        dm->dmDisplayFrequency = m ? m->hertz : 60;
        dm->dmFields = DM_POSITION;
    } else {
        if (index >= (unsigned)d->mode_count) return 0;
        m = &d->modes[index];
        dm->dmPelsWidth = m->width;
        dm->dmPelsHeight = m->height;
        dm->dmBitsPerPel = m->bits;
        dm->dmDisplayFrequency = m->hertz;
        dm->dmFields = 0;
    }
    dm->dmFields |= DM_BITSPERPEL | DM_PELSWIDTH | DM_PELSHEIGHT | DM_DISPLAYFREQUENCY;
    snprintf(dm->dmDeviceName, sizeof dm->dmDeviceName, "%s", d->name);
    return 1;
}

int ChangeDisplaySettingsExA(const char *name, DEVMODEA *dm, void *hwnd, unsigned flags, void *param) {
    Display *d = find(name);
    (void)hwnd;
    (void)param;
    if (!d || !dm) return DISP_CHANGE_BADPARAM;
    if (DEVMODE_TOO_SMALL(dm)) return DISP_CHANGE_BADMODE;
    if (!find_mode(d, dm->dmPelsWidth, dm->dmPelsHeight)) return DISP_CHANGE_BADMODE;
    d->width = dm->dmPelsWidth;
    d->height = dm->dmPelsHeight;
    if (flags & CDS_UPDATEREGISTRY) save();
    return DISP_CHANGE_SUCCESSFUL;
}

int SystemParametersInfoA(unsigned action, unsigned param, void *value, unsigned flags) {
    (void)param;
    (void)flags;
    if (action != SPI_SETDESKWALLPAPER || !value) return 0;
    load();
    snprintf(wallpaper, sizeof wallpaper, "%s", (const char *)value);
    save();
    return 1;
}

int LoadCursorA(int instance, int id) {
    (void)instance;
    return id;
}

int SetCursor(int handle) {
    int previous = cursor;
    cursor = handle;
    return previous;
}
