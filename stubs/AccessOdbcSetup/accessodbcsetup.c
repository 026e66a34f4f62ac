/* Stand-in for the setup part of the Microsoft Access ODBC driver (on Windows its ConfigDSN in
 * odbcjt32.dll), which 016 Privilege.exe reaches through SQLConfigDataSource (CREATEDSN, DELETEDSN).
 * unixODBC's SQLConfigDataSource hands the request to the ConfigDSN of the library named as the
 * driver's "Setup" in odbcinst.ini; no Debian driver ships one, and unixODBC loads it as a native
 * library, so this one is C. It writes or removes the data source in odbc.ini (the system or user
 * file, as SQLConfigDataSource has chosen) with unixODBC's installer calls; the driver itself can be
 * mdbtools' libmdbodbc.so. Register it, e.g. in odbcinst.ini:
 *   [Microsoft Access Driver (*.mdb)]
 *   Driver=/usr/lib/x86_64-linux-gnu/odbc/libmdbodbc.so
 *   Setup=/path/to/libaccessodbcsetup.so
 * Build: gcc -shared -fPIC -o libaccessodbcsetup.so accessodbcsetup.c -l:libodbcinst.so.2 */
#include <string.h>

typedef int BOOL;
typedef void *HWND;
typedef unsigned short WORD;
extern BOOL SQLWriteDSNToIni(const char *dsn, const char *driver);
extern BOOL SQLRemoveDSNFromIni(const char *dsn);
extern BOOL SQLWritePrivateProfileString(const char *section, const char *entry, const char *value, const char *file);

#define ODBC_ADD_DSN 1
#define ODBC_CONFIG_DSN 2
#define ODBC_REMOVE_DSN 3

/* Attributes come as KEY=VALUE pairs, each ended by a NUL, the list by a second NUL. */
static const char *attribute(const char *attributes, const char *key, size_t *len)
{
    size_t keylen = strlen(key);
    for (const char *p = attributes; p && *p; p += strlen(p) + 1) {
        if (strncasecmp(p, key, keylen) == 0 && p[keylen] == '=') {
            *len = strlen(p + keylen + 1);
            return p + keylen + 1;
        }
    }
    return NULL;
}

BOOL ConfigDSN(HWND parent, WORD request, const char *driver, const char *attributes)
{
    char dsn[256], key[256], value[1024];
    size_t len;
    const char *v = attribute(attributes, "DSN", &len);
    if (!v || len == 0 || len >= sizeof dsn)
        return 0;
    memcpy(dsn, v, len + 1);

    if (request == ODBC_REMOVE_DSN)
        return SQLRemoveDSNFromIni(dsn);
    if (request != ODBC_ADD_DSN && request != ODBC_CONFIG_DSN)
        return 0;
    if (!SQLWriteDSNToIni(dsn, driver))
        return 0;
    for (const char *p = attributes; *p; p += strlen(p) + 1) {
        const char *eq = strchr(p, '=');
        if (!eq || (size_t)(eq - p) >= sizeof key || strlen(eq + 1) >= sizeof value)
            continue;
        memcpy(key, p, eq - p);
        key[eq - p] = 0;
        if (strcasecmp(key, "DSN") == 0)
            continue;
        strcpy(value, eq + 1);
        if (!SQLWritePrivateProfileString(dsn, key, value, "odbc.ini"))
            return 0;
    }
    return 1;
}
