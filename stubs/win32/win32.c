/*
 * Stand-in for the Windows DLLs that SelbeFen calls (KERNEL32, advapi32, comdlg32 and CLib.dll),
 * which are not to be had here. Mono maps those DLL names to this library through the <dllmap>
 * entries of SelbeFen.exe.config. Paths arrive Windows-style and their backslashes become slashes.
 * The registry is read from a text file in the .reg export layout named by SELBEFEN_REGISTRY.
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>
#include <sys/wait.h>

#define ERROR_SUCCESS 0
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_MORE_DATA 234

static char *unix_path(const char *path)
{
    char *copy = strdup(path), *p;
    for (p = copy; *p; p++)
        if (*p == '\\')
            *p = '/';
    return copy;
}

/* KERNEL32 */

int32_t GetUserDefaultLCID(void)
{
    static const struct { const char *lang; int32_t lcid; } map[] = {
        {"zh", 2052}, {"cs", 1029}, {"da", 1030}, {"nl", 1043}, {"en", 1033}, {"fr", 1036},
        {"de", 1031}, {"hu", 1038}, {"it", 1040}, {"ja", 1041}, {"ko", 1042}, {"pl", 1045},
        {"ru", 1049}, {"es", 1034}, {"sv", 1053}};
    const char *lang = getenv("LC_ALL");
    size_t i;

    if (!lang || !*lang)
        lang = getenv("LANG");
    for (i = 0; lang && i < sizeof map / sizeof map[0]; i++)
        if (strncmp(lang, map[i].lang, 2) == 0)
            return map[i].lcid;
    return 1033;
}

int32_t GetTempPathA(int32_t nBufferLength, char *lpBuffer)
{
    const char *dir = getenv("TMPDIR");
    char path[4096];

    if (!dir || !*dir)
        dir = "/tmp";
    snprintf(path, sizeof path, "%s%s", dir, dir[strlen(dir) - 1] == '/' ? "" : "/");
    if ((int32_t)strlen(path) >= nBufferLength)
        return (int32_t)strlen(path) + 1;
    strcpy(lpBuffer, path);
    return (int32_t)strlen(path);
}

int32_t GetShortPathNameA(const char *lpszLongPath, char *lpszShortPath, int32_t cchBuffer)
{
    int32_t len = (int32_t)strlen(lpszLongPath);

    if (len >= cchBuffer)
        return len + 1;
    memcpy(lpszShortPath, lpszLongPath, len + 1);
    return len;
}

/* advapi32: an open key is the "[ROOT\subkey]" header of its section in the registry file. */

static const char *root_name(int32_t hKey)
{
    switch ((uint32_t)hKey) {
    case 0x80000000u: return "HKEY_CLASSES_ROOT";
    case 0x80000001u: return "HKEY_CURRENT_USER";
    case 0x80000002u: return "HKEY_LOCAL_MACHINE";
    case 0x80000003u: return "HKEY_USERS";
    }
    return NULL;
}

static char *open_keys[64];

/* Reads the value lpValueName of section key into value (unescaped); returns 0 when found. */
static int read_value(const char *key, const char *name, char *value, size_t size)
{
    const char *file = getenv("SELBEFEN_REGISTRY");
    char line[4096], want[1024];
    int in_section = 0, found = 0;
    FILE *reg;

    if (!file || !(reg = fopen(file, "r")))
        return -1;
    snprintf(want, sizeof want, "\"%s\"=\"", name);
    while (!found && fgets(line, sizeof line, reg)) {
        line[strcspn(line, "\r\n")] = '\0';
        if (line[0] == '[')
            in_section = strcasecmp(line, key) == 0;
        else if (in_section && strncasecmp(line, want, strlen(want)) == 0) {
            const char *p = line + strlen(want);
            size_t n = 0;
            for (; *p && *p != '"' && n + 1 < size; p++) {
                if (*p == '\\' && p[1])
                    p++;
                value[n++] = *p;
            }
            value[n] = '\0';
            found = 1;
        }
    }
    fclose(reg);
    return found ? 0 : -1;
}

int32_t RegOpenKeyExA(int32_t hKey, const char *lpSubKey, int32_t ulOptions, int32_t samDesired, int32_t *phkResult)
{
    const char *root = root_name(hKey);
    const char *file = getenv("SELBEFEN_REGISTRY");
    char key[1024], line[4096];
    int i, found = 0;
    FILE *reg;

    (void)ulOptions;
    (void)samDesired;
    if (!root || !file || !(reg = fopen(file, "r")))
        return ERROR_FILE_NOT_FOUND;
    snprintf(key, sizeof key, "[%s\\%s]", root, lpSubKey);
    while (!found && fgets(line, sizeof line, reg)) {
        line[strcspn(line, "\r\n")] = '\0';
        found = strcasecmp(line, key) == 0;
    }
    fclose(reg);
    if (!found)
        return ERROR_FILE_NOT_FOUND;
    for (i = 1; i < 64; i++)
        if (!open_keys[i]) {
            open_keys[i] = strdup(key);
            *phkResult = i;
            return ERROR_SUCCESS;
        }
    return ERROR_FILE_NOT_FOUND;
}

/* Called with lpData null to ask for the size only, then with a buffer of that size. */
int32_t RegQueryValueExA(int32_t hKey, const char *lpValueName, int32_t lpReserved, int32_t *lpType, char *lpData, int32_t *lpcbData)
{
    char value[4096];
    int32_t needed;

    (void)lpReserved;
    if (hKey <= 0 || hKey >= 64 || !open_keys[hKey] || read_value(open_keys[hKey], lpValueName, value, sizeof value))
        return ERROR_FILE_NOT_FOUND;
    needed = (int32_t)strlen(value) + 1;
    if (lpType)
        *lpType = 1; /* REG_SZ */
    if (lpData && *lpcbData < needed) {
        *lpcbData = needed;
        return ERROR_MORE_DATA;
    }
    if (lpData)
        memcpy(lpData, value, needed);
    *lpcbData = needed;
    return ERROR_SUCCESS;
}

int32_t RegCloseKey(int32_t hKey)
{
    if (hKey <= 0 || hKey >= 64 || !open_keys[hKey])
        return ERROR_FILE_NOT_FOUND;
    free(open_keys[hKey]);
    open_keys[hKey] = NULL;
    return ERROR_SUCCESS;
}

/* comdlg32: the fields of OpenFileName in mod_Lib, in order. */

typedef struct {
    int32_t lStructSize, lOwner, lInstance;
    char *sFilter, *sCustomFilter;
    int32_t lMaxCustFilter, lFilterIndex;
    char *sFile;
    int32_t lMaxFile;
    char *sFileTitle;
    int32_t lMaxFileTitle;
    char *sInitialDir, *sTitle;
    int32_t lFlags;
    int16_t iFileOffset, iFileExtension;
    char *sDefExt;
    int32_t lCustData, lHook;
    char *sTemplateName;
} OpenFileName;

/* Runs argv and waits; returns its exit status, or -1 when it could not run. */
static int run(char *const argv[], int out_fd)
{
    int status;
    pid_t pid = fork();

    if (pid == 0) {
        if (out_fd >= 0)
            dup2(out_fd, 1);
        execvp(argv[0], argv);
        _exit(127);
    }
    if (pid < 0 || waitpid(pid, &status, 0) < 0 || !WIFEXITED(status) || WEXITSTATUS(status) == 127)
        return -1;
    return WEXITSTATUS(status);
}

int32_t GetOpenFileNameA(OpenFileName *ofn)
{
    char title[1024], start[4096], chosen[4096];
    char *argv[] = {"zenity", "--file-selection", title, start, NULL};
    char *dir = unix_path(ofn->sInitialDir ? ofn->sInitialDir : "");
    int fds[2], ok;
    ssize_t n;

    snprintf(title, sizeof title, "--title=%s", ofn->sTitle ? ofn->sTitle : "");
    snprintf(start, sizeof start, "--filename=%s/", *dir ? dir : ".");
    free(dir);
    if (pipe(fds))
        return 0;
    ok = run(argv, fds[1]) == 0;
    close(fds[1]);
    n = read(fds[0], chosen, sizeof chosen - 1);
    close(fds[0]);
    if (!ok || n <= 0)
        return 0;
    chosen[strcspn(chosen, "\n")] = '\0';
    if ((int32_t)strlen(chosen) >= ofn->lMaxFile)
        return 0;
    strcpy(ofn->sFile, chosen);
    return 1;
}

/* CLib.dll: splits Parameters Windows-style (double quotes group, and are dropped). */

int32_t LaunchAppAndWait(const char *ApplicationName, const char *Parameters)
{
    char *args = unix_path(Parameters), *argv[64], *src = args, *dst;
    int argc = 0, quoted = 0, status;

    argv[argc++] = unix_path(ApplicationName);
    while (*src && argc < 63) {
        while (*src == ' ')
            src++;
        if (!*src)
            break;
        argv[argc++] = dst = src;
        for (; *src && (quoted || *src != ' '); src++)
            if (*src == '"')
                quoted = !quoted;
            else
                *dst++ = *src;
        if (*src)
            src++;
        *dst = '\0';
    }
    argv[argc] = NULL;
    status = run(argv, -1);
    free(argv[0]);
    free(args);
    return status >= 0;
}
