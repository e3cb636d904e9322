/* Stand-in for kernel32's MoveFileEx, which Mono on Linux does not have. Loaded with LD_PRELOAD,
   Mono finds MoveFileExW (or MoveFileEx) here. With MOVEFILE_DELAY_UNTIL_REBOOT the request is
   appended to the pending-operations file (what Windows keeps for the next boot):
   ${TMPDIR:-/tmp}/PendingFileRenameOperations, one line per request, "path" for a deletion and
   "path<TAB>new path" for a move. The setup asks for nothing else; other flags return FALSE. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>

#define MOVEFILE_DELAY_UNTIL_REBOOT 4

/* Writes a UTF-16 string from Mono's marshaller as UTF-8. */
static void put_utf8(FILE *out, const uint16_t *s)
{
    for (; *s; s++) {
        uint32_t c = *s;
        if (c >= 0xD800 && c < 0xDC00 && s[1] >= 0xDC00 && s[1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (*++s - 0xDC00);
        if (c < 0x80) {
            fputc(c, out);
        } else if (c < 0x800) {
            fputc(0xC0 | c >> 6, out);
            fputc(0x80 | (c & 0x3F), out);
        } else if (c < 0x10000) {
            fputc(0xE0 | c >> 12, out);
            fputc(0x80 | (c >> 6 & 0x3F), out);
            fputc(0x80 | (c & 0x3F), out);
        } else {
            fputc(0xF0 | c >> 18, out);
            fputc(0x80 | (c >> 12 & 0x3F), out);
            fputc(0x80 | (c >> 6 & 0x3F), out);
            fputc(0x80 | (c & 0x3F), out);
        }
    }
}

int MoveFileExW(const uint16_t *existing, const uint16_t *newName, int32_t flags)
{
    if (!(flags & MOVEFILE_DELAY_UNTIL_REBOOT))
        return 0;
    const char *dir = getenv("TMPDIR");
    char path[4096];
    snprintf(path, sizeof path, "%s/PendingFileRenameOperations", dir && *dir ? dir : "/tmp");
    FILE *out = fopen(path, "a");
    if (!out)
        return 0;
    put_utf8(out, existing);
    if (newName) {
        fputc('\t', out);
        put_utf8(out, newName);
    }
    fputc('\n', out);
    fclose(out);
    return 1;
}

int MoveFileEx(const uint16_t *existing, const uint16_t *newName, int32_t flags)
{
    return MoveFileExW(existing, newName, flags);
}
