/*
 * Stand-in for the Win32 process queries that PrivavioLibrary's ProcessInfo declares (kernel32
 * OpenProcess/LocalFree, ntdll NtQueryInformationProcess, advapi32 GetSecurityInfo and
 * LookupAccountSidA), answered from Linux's /proc. A process handle is the process id plus a tag;
 * the owner is the Unix user SID S-1-22-1-uid, named as the user database names that uid.
 */
#include <pwd.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

#define HANDLE_TAG 0x70000000
#define STATUS_INVALID_HANDLE 0xC0000008u
#define STATUS_INFO_LENGTH_MISMATCH 0xC0000004u
#define ERROR_INVALID_HANDLE 6

static int stat_process(intptr_t handle, struct stat *st)
{
    char path[64];
    snprintf(path, sizeof path, "/proc/%d", (int)(handle - HANDLE_TAG));
    return handle > HANDLE_TAG && stat(path, st) == 0;
}

void *OpenProcess(int access, int inherit, int pid)
{
    struct stat st;
    return pid > 0 && stat_process((intptr_t)pid + HANDLE_TAG, &st) ? (void *)((intptr_t)pid + HANDLE_TAG) : NULL;
}

/* Class 0 (ProcessBasicInformation): six pointer-sized fields; the last two are the id and the parent's id. */
unsigned NtQueryInformationProcess(void *handle, int info_class, intptr_t *info, unsigned length, unsigned *returned)
{
    char path[64], buf[512];
    int ppid = -1;
    if (info_class != 0 || length < 6 * sizeof(intptr_t)) return STATUS_INFO_LENGTH_MISMATCH;
    snprintf(path, sizeof path, "/proc/%d/stat", (int)((intptr_t)handle - HANDLE_TAG));
    FILE *f = (intptr_t)handle > HANDLE_TAG ? fopen(path, "r") : NULL;
    if (!f) return STATUS_INVALID_HANDLE;
    size_t n = fread(buf, 1, sizeof buf - 1, f);
    fclose(f);
    buf[n] = 0;
    char *end = strrchr(buf, ')'); /* the name in brackets may hold spaces and brackets itself */
    if (!end || sscanf(end + 1, " %*c %d", &ppid) != 1) return STATUS_INVALID_HANDLE;
    memset(info, 0, 6 * sizeof(intptr_t));
    info[4] = (intptr_t)handle - HANDLE_TAG;
    info[5] = ppid;
    if (returned) *returned = 6 * sizeof(intptr_t);
    return 0;
}

/* The owner SID lives in the returned descriptor block, which the caller frees with LocalFree. */
int GetSecurityInfo(void *handle, int object_type, int info, void **owner, void **group, void **dacl,
                    void **sacl, void **descriptor)
{
    struct stat st;
    if (!stat_process((intptr_t)handle, &st)) return ERROR_INVALID_HANDLE;
    uint8_t *sid = calloc(1, 16);
    sid[0] = 1;      /* revision */
    sid[1] = 2;      /* sub-authorities */
    sid[7] = 22;     /* authority 22: Unix users and groups */
    uint32_t sub[2] = { 1, (uint32_t)st.st_uid };
    memcpy(sid + 8, sub, sizeof sub);
    if (owner) *owner = sid;
    if (descriptor) *descriptor = sid;
    return 0;
}

int LookupAccountSidA(const char *system, const uint8_t *sid, char *name, unsigned *name_size, char *domain,
                      unsigned *domain_size, int *use)
{
    uint32_t sub[2];
    memcpy(sub, sid + 8, sizeof sub);
    struct passwd *pw = sid[7] == 22 && sub[0] == 1 ? getpwuid(sub[1]) : NULL;
    if (!pw) return 0; /* Windows: no account is mapped to this SID */
    const char *dom = "Unix User";
    if (*name_size <= strlen(pw->pw_name) || *domain_size <= strlen(dom)) {
        *name_size = strlen(pw->pw_name) + 1;
        *domain_size = strlen(dom) + 1;
        return 0;
    }
    strcpy(name, pw->pw_name);
    strcpy(domain, dom);
    *name_size = strlen(name);
    *domain_size = strlen(domain);
    if (use) *use = 1; /* SidTypeUser */
    return 1;
}

void *LocalFree(void *memory)
{
    free(memory);
    return NULL;
}
