/* Stand-in for coredll.dll, the Windows CE system library, built as libcoredll.so.
 * GetDeviceUniqueID derives 20 bytes from this machine's identity (/etc/machine-id, or the host
 * name where that is missing) and the application data; there is no device idle timer to reset.
 * Only the calls that mixHDJ makes are here. */
#include <stdio.h>
#include <string.h>
#include <unistd.h>

int GetDeviceUniqueID(const unsigned char *appdata, int appdata_length, int version,
                      unsigned char *output, int *output_length)
{
    char identity[256] = "";
    FILE *f = fopen("/etc/machine-id", "r");
    if (!f || !fgets(identity, sizeof identity, f))
        gethostname(identity, sizeof identity - 1);
    if (f)
        fclose(f);

    /* Five FNV-1a hashes, each seeded by its index, of the identity and then the data. */
    for (int part = 0; part < 5; part++) {
        unsigned int hash = 2166136261u ^ (unsigned int)part;
        for (size_t i = 0; identity[i] && identity[i] != '\n'; i++)
            hash = (hash ^ (unsigned char)identity[i]) * 16777619u;
        for (int i = 0; i < appdata_length; i++)
            hash = (hash ^ appdata[i]) * 16777619u;
        memcpy(output + part * 4, &hash, 4);
    }
    *output_length = 20;
    return 0;
}

void SystemIdleTimerReset(void) {}
