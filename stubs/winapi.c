/*
 * Stand-in for the two Windows API functions that ArpScan calls, for Mono on Linux:
 * SendARP (iphlpapi.dll) and FormatMessageA (kernel32). The build compiles this file twice,
 * as libiphlpapi.so and libkernel32.so, beside REDAlert.exe, where Mono looks for those names.
 * SendARP reads this machine's neighbour table, /proc/net/arp.
 */
#include <arpa/inet.h>
#include <netinet/in.h>
#include <stdio.h>
#include <string.h>
#include <sys/socket.h>
#include <unistd.h>

#define ERROR_BAD_NET_NAME 67 /* what SendARP returns for an address that does not answer */
#define ATF_COM 0x2           /* a complete entry in /proc/net/arp */

/* Looks the address (network byte order) up among the complete entries; 1 when found. */
static int lookup(unsigned int dest, unsigned char *mac)
{
    char line[256], ip[64], hw[64];
    unsigned int flags;
    struct in_addr addr;
    int found = 0;
    FILE *table = fopen("/proc/net/arp", "r");

    if (table == NULL)
        return 0;
    if (fgets(line, sizeof line, table) != NULL) /* the header line */
        while (!found && fgets(line, sizeof line, table) != NULL)
            found = sscanf(line, "%63s %*s %x %63s", ip, &flags, hw) == 3 && (flags & ATF_COM)
                && inet_aton(ip, &addr) && addr.s_addr == dest
                && sscanf(hw, "%hhx:%hhx:%hhx:%hhx:%hhx:%hhx",
                          &mac[0], &mac[1], &mac[2], &mac[3], &mac[4], &mac[5]) == 6;
    fclose(table);
    return found;
}

int SendARP(unsigned int DestIP, unsigned int SrcIP, unsigned char *pMacAddr, int *PhyAddrLen)
{
    unsigned char mac[6];
    int tries;

    (void)SrcIP;
    if (!lookup(DestIP, mac)) {
        /* One datagram to the address makes the kernel ask for it; then wait up to 3 s. */
        struct sockaddr_in to;
        int s = socket(AF_INET, SOCK_DGRAM, 0);

        memset(&to, 0, sizeof to);
        to.sin_family = AF_INET;
        to.sin_port = htons(9);
        to.sin_addr.s_addr = DestIP;
        if (s >= 0) {
            sendto(s, "", 0, 0, (struct sockaddr *)&to, sizeof to);
            close(s);
        }
        for (tries = 0; !lookup(DestIP, mac); tries++) {
            if (tries == 30)
                return ERROR_BAD_NET_NAME;
            usleep(100000);
        }
    }
    memcpy(pMacAddr, mac, 6);
    *PhyAddrLen = 6;
    return 0;
}

/* Writes the text of a code that SendARP above returns; 0 for any other code. */
int FormatMessageA(int dwFlags, int *lpSource, int dwMessageId, short dwLanguageId,
                   char *lpBuffer, int nSize, int *Arguments)
{
    (void)dwFlags;
    (void)lpSource;
    (void)dwLanguageId;
    (void)Arguments;
    if (dwMessageId != ERROR_BAD_NET_NAME || nSize <= 0)
        return 0;
    snprintf(lpBuffer, (size_t)nSize, "No device answered the ARP request for this address.\r\n");
    return (int)strlen(lpBuffer);
}
