/* Stand-in for kernel32's CopyFileEx on Linux, reached through the dllmap in BackupSync.exe.config:
   copies the existing file to the new name, both given as Windows paths ("\" separators).
   Mono passes the strings of a Declare Auto as UTF-8 and looks the entry up as "CopyFileEx". */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

static char *unix_path(const char *path)
{
    char *copy = strdup(path);
    for (char *c = copy; c && *c; c++)
        if (*c == '\\')
            *c = '/';
    return copy;
}

/* Returns non-zero on success and 0 on failure, as CopyFileEx does; the progress routine,
   its data, the cancel flag and the copy flags are not used. */
int CopyFileEx(const char *existing_name, const char *new_name, void *progress, int data, int cancel, int flags)
{
    char *from = unix_path(existing_name), *to = unix_path(new_name);
    FILE *in = from ? fopen(from, "rb") : NULL;
    FILE *out = in && to ? fopen(to, "wb") : NULL;
    int ok = out != NULL;
    char buffer[65536];
    size_t n;
    while (ok && (n = fread(buffer, 1, sizeof buffer, in)) > 0)
        ok = fwrite(buffer, 1, n, out) == n;
    ok = ok && !ferror(in);
    if (out && fclose(out) != 0)
        ok = 0;
    if (in)
        fclose(in);
    free(from);
    free(to);
    return ok;
}
