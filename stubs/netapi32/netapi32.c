/* Stand-in for Windows' netapi32.dll where Windows is missing: NetGetJoinInformation and
   NetApiBufferFree, reporting how this computer is joined (Samba's workgroup or domain, else the
   NIS domain, else a standalone computer in Windows' default workgroup). Built as libnetapi32.so
   beside BackupLib.AutoBackup.dll by its build (netapi32.targets), where Mono's DllImport finds it. */
#include <ctype.h>
#include <errno.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>

enum { NetSetupUnknownStatus, NetSetupUnjoined, NetSetupWorkgroupName, NetSetupDomainName };
#define NERR_Success 0
#define ERROR_NOT_ENOUGH_MEMORY 8
#define ERROR_BAD_NETPATH 53

/* The string Windows returns: UTF-16, in a buffer that NetApiBufferFree releases. */
static uint16_t *wide_copy(const char *text)
{
    size_t length = strlen(text);
    uint16_t *buffer = malloc((length + 1) * sizeof(uint16_t));
    if (buffer)
        for (size_t i = 0; i <= length; i++)
            buffer[i] = (unsigned char)text[i];
    return buffer;
}

static char *trim(char *text)
{
    char *end = text + strlen(text);
    while (isspace((unsigned char)*text)) text++;
    while (end > text && isspace((unsigned char)end[-1])) *--end = '\0';
    return text;
}

/* Samba's [global] workgroup, a domain when its security is "ads" or "domain"; 0 without smb.conf. */
static int samba_join(char *name, size_t size)
{
    FILE *file = fopen("/etc/samba/smb.conf", "r");
    char line[512];
    int status = NetSetupWorkgroupName, global = 1;
    if (!file) return 0;
    snprintf(name, size, "WORKGROUP");
    while (fgets(line, sizeof line, file)) {
        char *text = trim(line), *equals = strchr(text, '=');
        if (*text == '[') global = strncasecmp(text, "[global]", 8) == 0;
        if (!global || !equals || *text == '#' || *text == ';') continue;
        *equals = '\0';
        char *key = trim(text), *value = trim(equals + 1);
        if (strcasecmp(key, "workgroup") == 0) snprintf(name, size, "%s", value);
        if (strcasecmp(key, "security") == 0 && (strcasecmp(value, "ads") == 0 || strcasecmp(value, "domain") == 0))
            status = NetSetupDomainName;
    }
    fclose(file);
    return status;
}

/* Only this computer answers: NULL, "", ".", "localhost" or its host name, with or without "\\". */
static int is_local(const uint16_t *server)
{
    char name[256], host[256];
    size_t i = 0;
    if (!server) return 1;
    while (server[0] == '\\') server++;
    for (; server[i] && i < sizeof name - 1; i++) name[i] = server[i] < 128 ? (char)server[i] : '?';
    name[i] = '\0';
    if (gethostname(host, sizeof host) != 0) host[0] = '\0';
    host[sizeof host - 1] = '\0';
    char *dot = strchr(host, '.');
    if (dot) *dot = '\0';
    return !*name || !strcmp(name, ".") || !strcasecmp(name, "localhost") || !strcasecmp(name, host);
}

int NetGetJoinInformation(const uint16_t *server, uint16_t **name_buffer, int *status)
{
    char name[256];
    int join;
    if (!is_local(server)) {
        errno = ERROR_BAD_NETPATH;
        return ERROR_BAD_NETPATH;
    }
    join = samba_join(name, sizeof name);
    if (!join) {
        if (getdomainname(name, sizeof name) == 0 && name[0] && strcmp(name, "(none)") != 0)
            join = NetSetupDomainName;
        else {
            join = NetSetupUnjoined;
            snprintf(name, sizeof name, "WORKGROUP");
        }
    }
    *name_buffer = wide_copy(name);
    if (!*name_buffer) {
        errno = ERROR_NOT_ENOUGH_MEMORY;
        return ERROR_NOT_ENOUGH_MEMORY;
    }
    *status = join;
    return NERR_Success;
}

int NetApiBufferFree(void *buffer)
{
    free(buffer);
    return NERR_Success;
}
