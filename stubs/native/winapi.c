/*
 * Stand-in for the few Windows API entry points that the suite's programs reach and that have
 * no Linux library of their own (kernel32, mpr, shell32). Each program's App.config maps those
 * DLLs here with Mono's <dllmap>; the ODBC calls map to unixODBC instead. It is also the setup
 * library of the "SQL Server" driver entry in odbcinst.ini: unixODBC's SQLConfigDataSource hands
 * the DSN to ConfigDSN below, which writes it to odbc.ini through unixODBC's own calls.
 * Build: gcc -shared -fPIC -o stubs/native/libwinapi.so stubs/native/winapi.c
 */
#include <ctype.h>
#include <dlfcn.h>
#include <pwd.h>
#include <spawn.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stdio.h>
#include <sys/wait.h>
#include <unistd.h>

extern char **environ;

#define ERROR_MORE_DATA 234
#define ERROR_NOT_CONNECTED 2250

/* kernel32 GetComputerNameA: the host name up to its first dot, as Windows gives the NetBIOS
   name (upper case, at most 15 characters). */
int GetComputerNameA(char *buffer, uint32_t *size)
{
    char host[256] = "";
    if (gethostname(host, sizeof host - 1) != 0) return 0;
    host[strcspn(host, ".")] = 0;
    host[15] = 0;
    size_t n = strlen(host);
    if (buffer == NULL || size == NULL || *size < n + 1) {
        if (size) *size = (uint32_t)(n + 1);
        return 0;
    }
    for (size_t i = 0; i <= n; i++) buffer[i] = (char)toupper((unsigned char)host[i]);
    *size = (uint32_t)n;
    return 1;
}

/* mpr WNetGetUserA: with no network name given, the user of the current session. */
int WNetGetUserA(const char *name, char *user, uint32_t *length)
{
    (void)name;
    struct passwd *pw = getpwuid(geteuid());
    const char *u = pw ? pw->pw_name : getenv("USER");
    if (u == NULL) return ERROR_NOT_CONNECTED;
    size_t n = strlen(u);
    if (user == NULL || length == NULL || *length < n + 1) {
        if (length) *length = (uint32_t)(n + 1);
        return ERROR_MORE_DATA;
    }
    memcpy(user, u, n + 1);
    return 0;
}

/* A Windows path (C:\coge\x) as the working folder's layout holds it (C:/coge/x). */
static char *unix_path(const char *p)
{
    char *s = strdup(p ? p : "");
    for (char *c = s; *c; c++) if (*c == '\\') *c = '/';
    return s;
}

static int spawn(char *const argv[])
{
    pid_t pid;
    if (posix_spawnp(&pid, argv[0], NULL, NULL, argv, environ) != 0) return 0;
    return (int)pid;
}

/* shell32 ShellExecuteA: hands the file or link (a mailto: address) to the desktop's opener.
   Like Windows it returns a value above 32 on success and 2 (file not found) otherwise. */
intptr_t ShellExecuteA(intptr_t hwnd, const char *operation, const char *file,
                       const char *parameters, const char *directory, int show)
{
    (void)hwnd; (void)operation; (void)parameters; (void)directory; (void)show;
    if (file == NULL || *file == 0) return 2;
    char *target = strncmp(file, "mailto:", 7) == 0 ? strdup(file) : unix_path(file);
    char *argv[] = { "xdg-open", target, NULL };
    int pid = spawn(argv);
    free(target);
    return pid ? 42 : 2;
}

typedef struct { int32_t hProcess, hThread, dwProcessId, dwThreadId; } PROCESS_INFORMATION;

/* kernel32 CreateProcessA: starts the application named (or the first word of the command
   line when none is named) with the rest of the command line as its arguments. */
int CreateProcessA(const char *application, const char *commandLine, void *processAttributes,
                   void *threadAttributes, int inheritHandles, int creationFlags, void *environment,
                   const char *currentDirectory, void *startupInfo, PROCESS_INFORMATION *info)
{
    (void)processAttributes; (void)threadAttributes; (void)inheritHandles; (void)creationFlags;
    (void)environment; (void)currentDirectory; (void)startupInfo;
    char *line = unix_path(commandLine);
    char *argv[64];
    int argc = 0;
    char *app = application ? unix_path(application) : NULL;
    if (app) argv[argc++] = app;
    for (char *tok = strtok(line, " \t"); tok && argc < 63; tok = strtok(NULL, " \t")) argv[argc++] = tok;
    argv[argc] = NULL;
    int pid = argc ? spawn(argv) : 0;
    free(line);
    free(app);
    if (!pid) return 0;
    if (info) { info->hProcess = pid; info->hThread = 0; info->dwProcessId = pid; info->dwThreadId = 0; }
    return 1;
}

#define ODBC_ADD_DSN 1
#define ODBC_CONFIG_DSN 2
#define ODBC_REMOVE_DSN 3

/* ConfigDSN of the "SQL Server" driver: attributes come as key=value pairs, each ended by a
   null and the list by a second null. */
int ConfigDSN(void *hwnd, unsigned short request, const char *driver, const char *attributes)
{
    (void)hwnd;
    void *odbcinst = dlopen("libodbcinst.so.2", RTLD_NOW);
    if (odbcinst == NULL || attributes == NULL) return 0;
    int (*writeDsn)(const char *, const char *) = dlsym(odbcinst, "SQLWriteDSNToIni");
    int (*removeDsn)(const char *) = dlsym(odbcinst, "SQLRemoveDSNFromIni");
    int (*writeValue)(const char *, const char *, const char *, const char *) =
        dlsym(odbcinst, "SQLWritePrivateProfileString");
    int (*readValue)(const char *, const char *, const char *, char *, int, const char *) =
        dlsym(odbcinst, "SQLGetPrivateProfileString");
    char dsn[256] = "";
    for (const char *a = attributes; *a; a += strlen(a) + 1)
        if (strncasecmp(a, "DSN=", 4) == 0) snprintf(dsn, sizeof dsn, "%s", a + 4);
    int ok = 0;
    if (*dsn && writeDsn && removeDsn && writeValue && readValue) {
        char present[256] = "";
        readValue(dsn, "Driver", "", present, sizeof present, "odbc.ini");
        if (request == ODBC_REMOVE_DSN) ok = removeDsn(dsn);
        else if (request == ODBC_ADD_DSN || (request == ODBC_CONFIG_DSN && *present)) {
            ok = request == ODBC_ADD_DSN ? writeDsn(dsn, driver) : 1;
            for (const char *a = attributes; ok && *a; a += strlen(a) + 1) {
                const char *eq = strchr(a, '=');
                if (eq == NULL || strncasecmp(a, "DSN=", 4) == 0) continue;
                char key[256];
                snprintf(key, sizeof key, "%.*s", (int)(eq - a), a);
                ok = writeValue(dsn, key, eq + 1, "odbc.ini");
            }
        }
    }
    dlclose(odbcinst);
    return ok;
}
