/* Stand-in for the Windows DLLs kernel32, user32 and netapi32: just the functions that
   Printer Spooler Monitor declares. Built by gcc into libkernel32.so, libuser32.so and
   libnetapi32.so, which Mono finds through LD_LIBRARY_PATH.
   NetShareEnum reads this computer's share table from the text file named by
   NETAPI32_SHARES, one share a line: its name and its type number as Windows numbers them. */
#include <stdio.h>
#include <stdlib.h>
#include <stdint.h>

#define NERR_ServerNotStarted 2114

typedef struct { uint16_t *netname; uint32_t type; uint16_t *remark; } SHARE_INFO_1;

int SetProcessWorkingSetSize(void *process, intptr_t min, intptr_t max) { return 1; }

static int system_menu;
void *GetSystemMenu(void *window, int revert) { return &system_menu; }
int RemoveMenu(void *menu, unsigned position, unsigned flags) { return menu == &system_menu; }

int NetShareEnum(uint16_t *server, uint32_t level, void **buffer, uint32_t max,
                 uint32_t *read, uint32_t *total, uint32_t *resume)
{
    const char *path = getenv("NETAPI32_SHARES");
    FILE *file = path ? fopen(path, "r") : NULL;
    char names[64][81];
    unsigned long types[64];
    uint32_t count = 0, i, j;

    if (!file)
        return NERR_ServerNotStarted;
    while (count < 64 && fscanf(file, "%80s %lu", names[count], &types[count]) == 2)
        count++;
    fclose(file);

    /* the records first, then each name in UTF-16, then one empty remark for all */
    SHARE_INFO_1 *info = calloc(1, count * sizeof(SHARE_INFO_1) + count * 81 * 2 + 2);
    uint16_t *text = (uint16_t *)(info + count);
    for (i = 0; i < count; i++) {
        info[i].netname = text;
        for (j = 0; names[i][j]; j++)
            *text++ = (unsigned char)names[i][j];
        *text++ = 0;
        info[i].type = (uint32_t)types[i];
    }
    for (i = 0; i < count; i++)
        info[i].remark = text;
    *buffer = info;
    *read = *total = count;
    return 0;
}

int NetApiBufferFree(void *buffer) { free(buffer); return 0; }
