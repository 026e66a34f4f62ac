/* Stand-in for the setup part of the Microsoft Access ODBC driver (on Windows its ConfigDSN in
 * odbcjt32.dll), which 016 Privilege.exe reaches through SQLConfigDataSource (CREATEDSN, DELETEDSN).
 * unixODBC's SQLConfigDataSource hands the request to the ConfigDSN of the library named as the
 * driver's "Setup" in odbcinst.ini; no Debian driver ships one, and unixODBC loads it as a native
 * library, so this one is C. It writes or removes the data source in odbc.ini (the system or user
 * file, as SQLConfigDataSource has chosen) with unixODBC's installer calls. There is no Jet engine
 * here: the driver is Debian's SQLite ODBC driver (libsqliteodbc's libsqlite3odbc.so), so an .mdb
 * here is a SQLite file. The data source therefore also names its file under the key that driver
 * reads (Database, beside Access's DBQ; through a link, see dblink) and has the driver load this
 * same library as a SQLite extension (LoadExt): its sqlite3_extension_init adds the Access functions
 * that the program's SQL calls and SQLite lacks (CDATE). As Windows' ODBC installer does, the data
 * source is also kept where the program reads data sources: HKLM\SOFTWARE\ODBC\ODBC.INI (a key per DSN, its driver under "ODBC Data
 * Sources"), which on this machine is Mono's registry (MONO_REGISTRY_PATH, else /etc/mono/registry: a
 * folder per key, named in lower case as Mono names it, holding values.xml). Register it, e.g. in odbcinst.ini:
 *   [Microsoft Access Driver (*.mdb)]
 *   Driver=/usr/lib/x86_64-linux-gnu/odbc/libsqlite3odbc.so   (dpkg -L libsqliteodbc)
 *   Setup=/path/to/libaccessodbcsetup.so
 * Build: gcc -shared -fPIC -o libaccessodbcsetup.so accessodbcsetup.c -l:libodbcinst.so.2
 * (sqlite3ext.h from libsqlite3-dev). */
#define _GNU_SOURCE
#include <ctype.h>
#include <dlfcn.h>
#include <sqlite3ext.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>

SQLITE_EXTENSION_INIT1

typedef int BOOL;
typedef void *HWND;
typedef unsigned short WORD;
extern BOOL SQLWriteDSNToIni(const char *dsn, const char *driver);
extern BOOL SQLRemoveDSNFromIni(const char *dsn);
extern BOOL SQLWritePrivateProfileString(const char *section, const char *entry, const char *value, const char *file);

#define ODBC_ADD_DSN 1
#define ODBC_CONFIG_DSN 2
#define ODBC_REMOVE_DSN 3

BOOL ConfigDSN(HWND parent, WORD request, const char *driver, const char *attributes);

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

/* Text as an XML attribute or element holds it. */
static void xml(char *out, size_t n, const char *s)
{
    size_t len = 0;
    for (; *s && len + 7 < n; s++) {
        const char *e = *s == '&' ? "&amp;" : *s == '<' ? "&lt;" : *s == '>' ? "&gt;" : *s == '"' ? "&quot;" : NULL;
        if (e) { strcpy(out + len, e); len += strlen(e); } else out[len++] = *s;
    }
    out[len] = 0;
}

/* The folder of a key under HKLM\SOFTWARE\ODBC\ODBC.INI in Mono's registry, made if missing. */
static void regkey(char *dir, size_t n, const char *key, int make)
{
    const char *root = getenv("MONO_REGISTRY_PATH");
    size_t len = snprintf(dir, n, "%s/LocalMachine/software/odbc/odbc.ini/", root ? root : "/etc/mono/registry");
    for (; *key && len + 1 < n; key++)
        dir[len++] = tolower((unsigned char)*key);
    dir[len] = 0;
    for (char *p = dir + 1; make && *p; p++)
        if (*p == '/') { *p = 0; mkdir(dir, 0755); *p = '/'; }
    if (make)
        mkdir(dir, 0755);
}

/* Writes the DSN's name and driver into "ODBC Data Sources" (driver NULL: takes it out), keeping the other entries. */
static BOOL source(const char *dsn, const char *driver)
{
    char dir[1024], path[1100], name[620], value[600], *old = NULL;
    regkey(dir, sizeof dir, "ODBC Data Sources", 1);
    snprintf(path, sizeof path, "%s/values.xml", dir);
    FILE *f = fopen(path, "r");
    if (f) {
        fseek(f, 0, SEEK_END);
        long len = ftell(f);
        rewind(f);
        old = calloc(len + 1, 1);
        if (old && fread(old, 1, len, f) != (size_t)len) old[0] = 0;
        fclose(f);
    }
    if (!(f = fopen(path, "w"))) { free(old); return 0; }
    xml(value, sizeof value, dsn);
    snprintf(name, sizeof name, "name=\"%s\"", value);
    fputs("<values>\n", f);
    for (char *p = old ? strstr(old, "<value ") : NULL, *end; p && (end = strstr(p, "</value>")); p = strstr(end, "<value ")) {
        end += strlen("</value>");
        char *attr = strstr(p, "name=");
        if (!attr || attr > end || strncmp(attr, name, strlen(name)) != 0)
            fprintf(f, "%.*s\n", (int)(end - p), p);
    }
    if (driver) {
        xml(value, sizeof value, driver);
        fprintf(f, "<value %s type=\"string\">%s</value>\n", name, value);
    }
    fputs("</values>\n", f);
    free(old);
    return fclose(f) == 0;
}

/* The DSN's own key with its attributes (attributes NULL: the key is removed). */
static BOOL dsnkey(const char *dsn, const char *attributes)
{
    char dir[1024], path[1100], key[256], value[1024];
    regkey(dir, sizeof dir, dsn, attributes != NULL);
    snprintf(path, sizeof path, "%s/values.xml", dir);
    if (!attributes) {
        unlink(path);
        rmdir(dir);
        return 1;
    }
    FILE *f = fopen(path, "w");
    if (!f)
        return 0;
    fputs("<values>\n", f);
    for (const char *p = attributes; *p; p += strlen(p) + 1) {
        const char *eq = strchr(p, '=');
        if (!eq || (size_t)(eq - p) >= sizeof key / 2 || strncasecmp(p, "DSN=", 4) == 0)
            continue;
        memcpy(value, p, eq - p);
        value[eq - p] = 0;
        xml(key, sizeof key, value);
        xml(value, sizeof value, eq + 1);
        fprintf(f, "<value name=\"%s\" type=\"string\">%s</value>\n", key, value);
    }
    fputs("</values>\n", f);
    return fclose(f) == 0;
}

/* The name under which the DSN gives the SQLite driver its file (Database): a link of the DSN's own,
 * accessdsn/<DSN> beside this library, to the file. unixODBC keeps what a process has read of odbc.ini
 * for 20 seconds and more (its ini cache), so a program that points a DSN at another file and connects
 * at once would be handed the file named before; the link's name stays, and moves with the DSN. */
static int dblink(char *link, size_t n, const char *dsn)
{
    Dl_info self;
    if (!dladdr((void *)ConfigDSN, &self) || !self.dli_fname || strlen(self.dli_fname) >= n)
        return 0;
    strcpy(link, self.dli_fname);
    char *slash = strrchr(link, '/');
    size_t len = slash ? (size_t)(slash - link) : 0;
    if (snprintf(link + len, n - len, "%saccessdsn", slash ? "/" : "") >= (int)(n - len))
        return 0;
    mkdir(link, 0755);
    len = strlen(link);
    return snprintf(link + len, n - len, "/%s", dsn) < (int)(n - len);
}

BOOL ConfigDSN(HWND parent, WORD request, const char *driver, const char *attributes)
{
    char dsn[256], key[256], value[1024], link[1024];
    size_t len;
    const char *v = attribute(attributes, "DSN", &len);
    if (!v || len == 0 || len >= sizeof dsn || strchr(v, '/'))
        return 0;
    memcpy(dsn, v, len + 1);
    if (!dblink(link, sizeof link, dsn))
        return 0;

    if (request == ODBC_REMOVE_DSN) {
        unlink(link);
        return SQLRemoveDSNFromIni(dsn) && source(dsn, NULL) && dsnkey(dsn, NULL);
    }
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
        if (strcasecmp(key, "DBQ") == 0 && (unlink(link), symlink(value, link) != 0 || !SQLWritePrivateProfileString(dsn, "Database", link, "odbc.ini")))
            return 0;
    }
    Dl_info self;
    if (!dladdr((void *)ConfigDSN, &self) || !SQLWritePrivateProfileString(dsn, "LoadExt", self.dli_fname, "odbc.ini"))
        return 0;
    return source(dsn, driver) && dsnkey(dsn, attributes);
}

/* Access's CDATE, on the dates the program keeps as text: "M/D/Y" as the US locale writes them (a year
 * of two digits is 1930-2029, as Access reads it) or "Y-M-D", either with an optional time "H:M[:S]"
 * [AM|PM]. It gives the date as SQLite keeps dates, "YYYY-MM-DD", with " HH:MM:SS" when the text has a
 * time; NULL stays NULL; other text fails the statement, as Access fails it. */
static void cdate(sqlite3_context *ctx, int argc, sqlite3_value **argv)
{
    static const int mdays[] = {31, 29, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31};
    const char *s = (const char *)sqlite3_value_text(argv[0]);
    int y = 0, m = 0, d = 0, hh = 0, mi = 0, ss = 0, n = 0, t = 0;
    char ampm[3] = "", out[32];
    if (!s) {
        sqlite3_result_null(ctx);
        return;
    }
    if (sscanf(s, " %d-%d-%d%n", &y, &m, &d, &n) != 3) {
        n = 0;
        if (sscanf(s, " %d/%d/%d%n", &m, &d, &y, &n) == 3 && y < 100)
            y += y < 30 ? 2000 : 1900;
    }
    if (n && (s[n] == ' ' || s[n] == 'T') && sscanf(s + n + 1, "%d:%d%n", &hh, &mi, &t) == 2) {
        n += 1 + t;
        if (s[n] == ':' && sscanf(s + n + 1, "%d%n", &ss, &t) == 1)
            n += 1 + t;
        if (sscanf(s + n, " %2[AaPp]%*[Mm]%n", ampm, &t) == 1 && hh >= 1 && hh <= 12) {
            hh = hh % 12 + (toupper((unsigned char)ampm[0]) == 'P' ? 12 : 0);
            n += t;
        }
        t = 1;
    }
    while (n && s[n] == ' ')
        n++;
    if (!n || s[n] || m < 1 || m > 12 || d < 1 || d > mdays[m - 1] || (m == 2 && d == 29 && (y % 4 || (y % 100 == 0 && y % 400))) ||
        y < 100 || y > 9999 || hh > 23 || mi > 59 || ss > 59 || hh < 0 || mi < 0 || ss < 0) {
        sqlite3_result_error(ctx, "Data type mismatch in criteria expression.", -1);
        return;
    }
    if (t)
        snprintf(out, sizeof out, "%04d-%02d-%02d %02d:%02d:%02d", y, m, d, hh, mi, ss);
    else
        snprintf(out, sizeof out, "%04d-%02d-%02d", y, m, d);
    sqlite3_result_text(ctx, out, -1, SQLITE_TRANSIENT);
}

/* The entry point SQLite calls when the driver loads this library (LoadExt of the data source). */
int sqlite3_extension_init(sqlite3 *db, char **err, const sqlite3_api_routines *api)
{
    SQLITE_EXTENSION_INIT2(api);
    return sqlite3_create_function(db, "CDATE", 1, SQLITE_UTF8 | SQLITE_DETERMINISTIC, NULL, cdate, NULL, NULL);
}
