/*
 * Stand-in for LASDK.dll, the analyzer maker's Windows DLL, and for the USB logic analyzer behind it.
 * Neither can be had on this machine. Built as libLASDK.so, it is what Mono loads for the program's
 * DllImport("LASDK.dll"). It exports only the functions that Form1 calls, with the signatures of
 * src/LaSDK_Class.vb. It does not evaluate triggers, and its saved file is its own plain text.
 *
 * Settings, read from the environment at ulaSDKInit:
 *   LASDK_LA_ID       the ID the attached analyzer reports (default 8246; 0: no analyzer attached)
 *   LASDK_SIGNAL      a text file of hex sample words, one a line, repeated for the whole capture
 *                     (without it the probes see a binary counter: sample n is n)
 *   LASDK_CAPTURE_MS  how long a capture runs before it is ready (default 500)
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

#define DEPTH 65536

typedef struct {
    int iFlag, iDelay, iWidth, iPassCount, iFreq, iFreqHi, iExtClk, iTrPos;
    int lpiCont[16];
    unsigned char lpbTrigData[1024];
} TRIG;

static int is_open, la_id, capture_ms, mode, threshold, rate, samples_num = DEPTH;
static char signal_path[4096];
static int capturing, ready;
static struct timespec started;
static unsigned int capture[DEPTH];
static int captured; /* sample count of the last finished capture; 0: none */

static int env_int(const char *name, int fallback)
{
    const char *v = getenv(name);
    return v && *v ? atoi(v) : fallback;
}

int ulaSDKInit(void)
{
    const char *path = getenv("LASDK_SIGNAL");
    la_id = env_int("LASDK_LA_ID", 8246);
    capture_ms = env_int("LASDK_CAPTURE_MS", 500);
    snprintf(signal_path, sizeof signal_path, "%s", path ? path : "");
    is_open = la_id != 0;
    return is_open;
}

int ulaSDKClose(void)
{
    int was_open = is_open;
    is_open = capturing = 0;
    return was_open;
}

int ulaSDKGetLaID(void) { return la_id; }

int ulaSDKThreshold(int iPod, int iThres_mV)
{
    (void)iPod;
    if (is_open) threshold = iThres_mV;
    return is_open;
}

int ulaSDKSetHwInfo(int iIndex, int *iValue)
{
    if (is_open && iIndex == 5) mode = *iValue;
    return is_open;
}

int ulaSDKGetMaxSamplesNum(void) { return DEPTH; }
int ulaSDKGetSamplesNum(void) { return samples_num; }

int ulaSDKSetSamplesNum(int iSize)
{
    if (iSize < 1 || iSize > DEPTH) return 0;
    samples_num = iSize;
    return 1;
}

int ulaSDKClearTrigger(TRIG *lptr)
{
    memset(lptr->lpbTrigData, 8, sizeof lptr->lpbTrigData); /* LA_TRIG_DONT_CARE */
    return 1;
}

int ulaSDKSetChTrigger(TRIG *lptr, int iLevel, int iCh, int iTrig, int iCondLogic)
{
    (void)iCondLogic;
    if (iCh < 0 || iCh > 35 || iLevel < 0 || iLevel * 36 + iCh >= 1024) return 0;
    lptr->lpbTrigData[iLevel * 36 + iCh] = (unsigned char)iTrig;
    return 1;
}

int ulaSDKCapture(TRIG *lptr)
{
    if (!is_open) return 0;
    rate = lptr->iFreq;
    clock_gettime(CLOCK_MONOTONIC, &started);
    capturing = 1;
    ready = 0;
    return 1;
}

int ulaSDKStopCapture(void)
{
    int was_capturing = capturing;
    capturing = 0;
    return was_capturing;
}

/* Takes samples_num samples from the signal file, repeated, or from the counter. */
static void take_samples(void)
{
    static unsigned int signal[DEPTH];
    unsigned int word;
    int n = 0, i;
    FILE *f = *signal_path ? fopen(signal_path, "r") : NULL;
    if (f) {
        while (n < DEPTH && fscanf(f, "%x", &word) == 1) signal[n++] = word;
        fclose(f);
    }
    for (i = 0; i < samples_num; i++) capture[i] = n ? signal[i % n] : (unsigned int)i;
    captured = samples_num;
}

int ulaSDKIsCaptureReady(void)
{
    struct timespec now;
    if (capturing) {
        clock_gettime(CLOCK_MONOTONIC, &now);
        if ((now.tv_sec - started.tv_sec) * 1000L + (now.tv_nsec - started.tv_nsec) / 1000000L >= capture_ms) {
            take_samples();
            capturing = 0;
            ready = 1;
        }
    }
    return ready;
}

int ulaSDKGetBusData(int iMSB, int iLSB, unsigned int *pUserData, int *lpiSize, int iStartSamplePos)
{
    int width = iMSB - iLSB + 1, i = 0;
    unsigned int mask = width >= 32 ? 0xFFFFFFFFu : (1u << width) - 1;
    if (!captured || iStartSamplePos < 0) return 0;
    for (; i < *lpiSize && iStartSamplePos + i < captured; i++)
        pUserData[i] = (capture[iStartSamplePos + i] >> iLSB) & mask;
    *lpiSize = i;
    return 1;
}

int ulaSDKSaveAsLawFile(const char *szFilePathName)
{
    int i;
    FILE *f;
    if (!captured || !(f = fopen(szFilePathName, "w"))) return 0;
    fprintf(f, "LASDK stand-in capture\n%d %d %d %d\n", mode, rate, threshold, captured);
    for (i = 0; i < captured; i++) fprintf(f, "%X\n", capture[i]);
    return fclose(f) == 0;
}
