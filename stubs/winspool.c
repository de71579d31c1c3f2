/*
 * Stand-in for the Windows print spooler (winspool.drv) and the one kernel32.dll call that
 * fenlario_api_ptr and fenlario_api_ptr2 make. It knows a single printer, "mivarex Printer",
 * with a few papers. src/mivarex.vbproj builds it as libwinspool.drv.so beside mivarex.dll when
 * not on Windows, and mivarex.dll.config points winspool.drv and kernel32.dll at it.
 */
#include <string.h>

#define DC_PAPERS 2
#define DC_PAPERNAMES 16
#define PAPER_NAME_SIZE 64

static const char PRINTER[] = "mivarex Printer";

static const struct {
    short kind;
    const char *name; /* Shift_JIS */
} PAPERS[] = {
    {1, "Letter"},
    {9, "A4"},
    {13, "B5 (JIS)"},
    {43, "\x82\xcd\x82\xaa\x82\xab"}, /* hagaki, the Japanese postcard */
};

#define PAPER_COUNT ((int)(sizeof PAPERS / sizeof PAPERS[0]))

/* DC_PAPERS fills the paper kinds, DC_PAPERNAMES 64-byte names; both return the number of
   papers, also when pOutput is null. Any other printer or capability gives -1. */
int DeviceCapabilitiesA(const char *pDevice, const char *pPort, unsigned short fwCapability,
                        void *pOutput, const void *pDevMode)
{
    int i;
    (void)pPort;
    (void)pDevMode;
    if (pDevice == NULL || strcmp(pDevice, PRINTER) != 0)
        return -1;
    if (fwCapability == DC_PAPERS) {
        for (i = 0; pOutput != NULL && i < PAPER_COUNT; i++)
            ((short *)pOutput)[i] = PAPERS[i].kind;
        return PAPER_COUNT;
    }
    if (fwCapability == DC_PAPERNAMES) {
        for (i = 0; pOutput != NULL && i < PAPER_COUNT; i++)
            strncpy((char *)pOutput + i * PAPER_NAME_SIZE, PAPERS[i].name, PAPER_NAME_SIZE);
        return PAPER_COUNT;
    }
    return -1;
}

/* Copies Length bytes from Source to Destination; the two may overlap. */
void RtlMoveMemory(void *Destination, const void *Source, long long Length)
{
    memmove(Destination, Source, (size_t)Length);
}
