/*
 * Stand-in for the Win32 entry points that the VB files Declare from kernel32, shell32, user32
 * and advapi32, which do not exist off Windows. Built by gcc into libprivaviowin32.so and mapped
 * to those DLL names with <dllmap> in PrivavioLibrary.dll.config and PrivavioProcessViewer.exe.config.
 * The INI and FindFirstFile calls do the real work; icons, the shell and token privileges refuse.
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <dirent.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

#define INVALID_HANDLE_VALUE ((void *)(intptr_t)-1)

/* ---- paths: Windows takes \ as a separator too; a bare INI name lives in %windir% ---- */

static char *unix_path(const char *p)
{
    char *s = strdup(p ? p : "");
    for (char *c = s; *c; c++)
        if (*c == '\\') *c = '/';
    return s;
}

static char *ini_path(const char *file)
{
    char *s = unix_path(file);
    const char *windir = getenv("windir");
    if (!strchr(s, '/') && windir && *windir) {
        char *full = malloc(strlen(windir) + strlen(s) + 2);
        sprintf(full, "%s/%s", windir, s);
        free(s);
        s = unix_path(full);
        free(full);
    }
    return s;
}

/* ---- INI files: read whole, work on lines, write back ---- */

typedef struct { char **line; int n; } ini_t;

static void ini_load(ini_t *ini, const char *path)
{
    ini->line = NULL; ini->n = 0;
    FILE *f = fopen(path, "rb");
    if (!f) return;
    char *buf = NULL; size_t cap = 0; ssize_t len;
    while ((len = getline(&buf, &cap, f)) >= 0) {
        while (len > 0 && (buf[len - 1] == '\n' || buf[len - 1] == '\r')) buf[--len] = 0;
        ini->line = realloc(ini->line, sizeof(char *) * (ini->n + 1));
        ini->line[ini->n++] = strdup(buf);
    }
    free(buf);
    fclose(f);
}

static int ini_save(ini_t *ini, const char *path)
{
    FILE *f = fopen(path, "wb");
    if (!f) return 0;
    for (int i = 0; i < ini->n; i++) fprintf(f, "%s\r\n", ini->line[i]);
    return fclose(f) == 0;
}

static void ini_free(ini_t *ini)
{
    for (int i = 0; i < ini->n; i++) free(ini->line[i]);
    free(ini->line);
}

static void ini_remove(ini_t *ini, int from, int count)
{
    for (int i = from; i < from + count; i++) free(ini->line[i]);
    memmove(ini->line + from, ini->line + from + count, sizeof(char *) * (ini->n - from - count));
    ini->n -= count;
}

static void ini_insert(ini_t *ini, int at, char *text)
{
    ini->line = realloc(ini->line, sizeof(char *) * (ini->n + 1));
    memmove(ini->line + at + 1, ini->line + at, sizeof(char *) * (ini->n - at));
    ini->line[at] = text;
    ini->n++;
}

/* trimmed copy of s[0..len) */
static char *trimmed(const char *s, size_t len)
{
    while (len && isspace((unsigned char)*s)) { s++; len--; }
    while (len && isspace((unsigned char)s[len - 1])) len--;
    return strndup(s, len);
}

/* section name of a "[name]" line, or NULL */
static char *section_of(const char *l)
{
    while (isspace((unsigned char)*l)) l++;
    if (*l != '[') return NULL;
    const char *end = strchr(l, ']');
    return end ? trimmed(l + 1, end - l - 1) : NULL;
}

/* key name of a "key=value" line (NULL for blanks and ; comments); *value points past '=' */
static char *key_of(const char *l, const char **value)
{
    while (isspace((unsigned char)*l)) l++;
    if (!*l || *l == ';' || *l == '[') return NULL;
    const char *eq = strchr(l, '=');
    *value = eq ? eq + 1 : l + strlen(l);
    return trimmed(l, eq ? (size_t)(eq - l) : strlen(l));
}

/* finds [section]: *start = its header line, *end = one past its last line; 0 if absent */
static int find_section(ini_t *ini, const char *section, int *start, int *end)
{
    for (int i = 0; i < ini->n; i++) {
        char *s = section_of(ini->line[i]);
        int hit = s && strcasecmp(s, section) == 0;
        free(s);
        if (!hit) continue;
        int j = i + 1;
        for (char *t; j < ini->n; j++)
            if ((t = section_of(ini->line[j]))) { free(t); break; }
        *start = i; *end = j;
        return 1;
    }
    return 0;
}

static int find_key(ini_t *ini, int start, int end, const char *key, const char **value)
{
    for (int i = start + 1; i < end; i++) {
        const char *v;
        char *k = key_of(ini->line[i], &v);
        int hit = k && strcasecmp(k, key) == 0;
        free(k);
        if (hit) { *value = v; return i; }
    }
    return -1;
}

/* copies a NUL-separated, double-NUL-ended list as Windows does, truncating to fit */
static unsigned list_out(char *out, unsigned size, char **names, int n)
{
    unsigned used = 0;
    if (size < 2) { if (size) out[0] = 0; return 0; }
    for (int i = 0; i < n; i++) {
        size_t l = strlen(names[i]);
        if (used + l + 2 > size) {
            size_t fit = size - used - 2;
            memcpy(out + used, names[i], fit);
            used += fit;
            out[used] = 0; out[used + 1] = 0;
            return size - 2;
        }
        memcpy(out + used, names[i], l + 1);
        used += l + 1;
    }
    out[used] = 0;
    return used;
}

unsigned GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                                  char *out, unsigned size, const char *file)
{
    char *path = ini_path(file);
    ini_t ini;
    ini_load(&ini, path);
    free(path);
    char **names = NULL;
    int n = 0, start, end;
    unsigned result;
    if (!app || !key) {
        /* list of section names, or of the keys in one section */
        if (!app) {
            for (int i = 0; i < ini.n; i++) {
                char *s = section_of(ini.line[i]);
                if (s) { names = realloc(names, sizeof(char *) * (n + 1)); names[n++] = s; }
            }
        } else if (find_section(&ini, app, &start, &end)) {
            for (int i = start + 1; i < end; i++) {
                const char *v;
                char *k = key_of(ini.line[i], &v);
                if (k) { names = realloc(names, sizeof(char *) * (n + 1)); names[n++] = k; }
            }
        }
        result = list_out(out, size, names, n);
        for (int i = 0; i < n; i++) free(names[i]);
        free(names);
    } else {
        const char *v;
        char *value;
        if (find_section(&ini, app, &start, &end) && find_key(&ini, start, end, key, &v) >= 0) {
            value = trimmed(v, strlen(v));
            size_t l = strlen(value);
            if (l >= 2 && (value[0] == '"' || value[0] == '\'') && value[l - 1] == value[0]) {
                memmove(value, value + 1, l - 2);
                value[l - 2] = 0;
            }
        } else {
            value = strdup(def ? def : ""); /* Windows drops the default's trailing blanks */
            for (size_t l = strlen(value); l && isspace((unsigned char)value[l - 1]); ) value[--l] = 0;
        }
        size_t l = strlen(value);
        if (size == 0) result = 0;
        else {
            if (l > size - 1) l = size - 1;
            memcpy(out, value, l);
            out[l] = 0;
            result = (unsigned)l;
        }
        free(value);
    }
    ini_free(&ini);
    return result;
}

unsigned GetPrivateProfileIntA(const char *app, const char *key, int def, const char *file)
{
    char buf[64];
    if (!app || !key || GetPrivateProfileStringA(app, key, "", buf, sizeof buf, file) == 0)
        return (unsigned)def;
    const char *p = buf;
    int neg = 0, base = 10;
    if (*p == '-' || *p == '+') neg = (*p++ == '-');
    if (p[0] == '0' && (p[1] == 'x' || p[1] == 'X')) { base = 16; p += 2; }
    unsigned long v = strtoul(p, NULL, base);
    return neg ? 0 : (unsigned)v; /* as Windows: a value below zero reads as 0 */
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{
    if (!app)
        return !key && !value; /* all-null only flushes; nothing is cached here */
    char *path = ini_path(file);
    ini_t ini;
    ini_load(&ini, path);
    int start, end, ok = 1, changed = 1;
    int found = find_section(&ini, app, &start, &end);
    if (!key) {
        if (found) ini_remove(&ini, start, end - start); else changed = 0;
    } else {
        const char *v;
        int at = found ? find_key(&ini, start, end, key, &v) : -1;
        if (!value) {
            if (at >= 0) ini_remove(&ini, at, 1); else changed = 0;
        } else {
            char *text;
            if (at >= 0) { /* the key keeps its spelling in the file */
                const char *eq = strchr(ini.line[at], '=');
                int keylen = eq ? (int)(eq - ini.line[at]) : (int)strlen(ini.line[at]);
                text = malloc(keylen + strlen(value) + 2);
                sprintf(text, "%.*s=%s", keylen, ini.line[at], value);
                free(ini.line[at]);
                ini.line[at] = text;
            } else {
                text = malloc(strlen(key) + strlen(value) + 2);
                sprintf(text, "%s=%s", key, value);
                if (found) {
                    int last = end; /* after the section's last non-blank line */
                    while (last > start + 1 && !*ini.line[last - 1]) last--;
                    ini_insert(&ini, last, text);
                } else {
                    char *head = malloc(strlen(app) + 3);
                    sprintf(head, "[%s]", app);
                    ini_insert(&ini, ini.n, head);
                    ini_insert(&ini, ini.n, text);
                }
            }
        }
    }
    if (changed) ok = ini_save(&ini, path);
    ini_free(&ini);
    free(path);
    return ok;
}

/* ---- FindFirstFileA / FindNextFileA / FindClose into WIN32_FIND_DATAA (FindData2) ---- */

typedef struct { uint32_t low, high; } filetime_t;

typedef struct {
    uint32_t attributes;
    filetime_t creation, access, write;
    uint32_t size_high, size_low;
    uint32_t reserved0, reserved1;
    char name[260];
    char alternate[14];
} find_data_t;

typedef struct { DIR *dir; char *folder; char *mask; } find_t;

/* Windows wildcards: * any run, ? one character, case-insensitive; "*.*" matches every name */
static int wild(const char *m, const char *s)
{
    if (!*m) return !*s;
    if (*m == '*') return wild(m + 1, s) || (*s && wild(m, s + 1));
    if (!*s) return 0;
    if (*m == '?' || tolower((unsigned char)*m) == tolower((unsigned char)*s)) return wild(m + 1, s + 1);
    return 0;
}

static filetime_t to_filetime(struct timespec t)
{
    uint64_t v = ((uint64_t)t.tv_sec + 11644473600ULL) * 10000000ULL + (uint64_t)t.tv_nsec / 100;
    filetime_t f = { (uint32_t)v, (uint32_t)(v >> 32) };
    return f;
}

static int next_match(find_t *h, find_data_t *data)
{
    struct dirent *e;
    while ((e = readdir(h->dir))) {
        if (strcmp(h->mask, "*.*") != 0 && !wild(h->mask, e->d_name)) continue;
        char *full = malloc(strlen(h->folder) + strlen(e->d_name) + 2);
        sprintf(full, "%s/%s", h->folder, e->d_name);
        struct stat st;
        int ok = stat(full, &st) == 0 || lstat(full, &st) == 0;
        free(full);
        if (!ok) continue;
        memset(data, 0, sizeof *data);
        data->attributes = S_ISDIR(st.st_mode) ? 0x10 : 0x80;
        if (!(st.st_mode & S_IWUSR)) data->attributes |= 0x01;
        data->creation = to_filetime(st.st_ctim);
        data->access = to_filetime(st.st_atim);
        data->write = to_filetime(st.st_mtim);
        if (!S_ISDIR(st.st_mode)) {
            data->size_high = (uint32_t)((uint64_t)st.st_size >> 32);
            data->size_low = (uint32_t)st.st_size;
        }
        strncpy(data->name, e->d_name, sizeof data->name - 1);
        return 1;
    }
    return 0;
}

int FindClose(void *handle)
{
    find_t *h = handle;
    if (!h || handle == INVALID_HANDLE_VALUE) return 0;
    closedir(h->dir);
    free(h->folder);
    free(h->mask);
    free(h);
    return 1;
}

void *FindFirstFileA(const char *pattern, find_data_t *data)
{
    char *p = unix_path(pattern);
    char *slash = strrchr(p, '/');
    find_t *h = calloc(1, sizeof *h);
    h->folder = slash ? (slash == p ? strdup("/") : strndup(p, slash - p)) : strdup(".");
    h->mask = strdup(slash ? slash + 1 : p);
    free(p);
    h->dir = *h->mask ? opendir(h->folder) : NULL;
    if (!h->dir) { free(h->folder); free(h->mask); free(h); return INVALID_HANDLE_VALUE; }
    if (!next_match(h, data)) { FindClose(h); return INVALID_HANDLE_VALUE; }
    return h;
}

int FindNextFileA(void *handle, find_data_t *data)
{
    if (!handle || handle == INVALID_HANDLE_VALUE) return 0;
    return next_match(handle, data);
}

/* ---- shell32: no icons here, and nothing is launched ---- */

int ExtractIconA(int instance, const char *file, int index)
{
    return 0;
}

int ExtractIconExA(const char *file, int index, int *large, int *small, int count)
{
    if (large) *large = 0;
    if (small) *small = 0;
    return 0;
}

/* SE_ERR_NOASSOC: no program is associated here to open the file or link */
int ShellExecuteA(int hwnd, const char *operation, const char *file, const char *parameters,
                  const char *directory, int show)
{
    return 31;
}

/* ---- advapi32: token privileges are refused ---- */

int OpenProcessToken(void *process, int access, void **token)
{
    if (token) *token = NULL;
    return 0;
}

int LookupPrivilegeValueA(const char *system, const char *name, void *luid)
{
    return 0;
}

int AdjustTokenPrivileges(void *token, int disable_all, void *new_state, int length,
                          void *previous_state, void *return_length)
{
    return 0;
}

/* ---- kernel32 / user32: succeed ---- */

int CloseHandle(int handle)
{
    return 1;
}

int LockWindowUpdate(int hwnd)
{
    return 1;
}
