/* STAND-IN for the setup part (ConfigDSN) of the accounting program's ODBC driver, which does
 * not exist on Linux. unixODBC's SQLConfigDataSource loads it through the driver's Setup entry
 * in odbcinst.ini. ODBC_ADD_DSN writes the DSN named by DSN= to odbc.ini with this driver, the
 * attributes given, and DATAFILE as the Database that Debian's SQLite ODBC driver opens. */
#include <stdio.h>
#include <string.h>
#include <strings.h>

#define ODBC_ADD_DSN 1
#define ODBC_ADD_SYS_DSN 4
int SQLWritePrivateProfileString(const char *section, const char *entry, const char *value,
                                 const char *file);

int ConfigDSN(void *hwnd, unsigned short request, const char *driver, const char *attributes)
{
    char dsn[256] = "";
    const char *a;
    (void)hwnd;
    if (request != ODBC_ADD_DSN && request != ODBC_ADD_SYS_DSN) return 0;
    for (a = attributes; a && *a; a += strlen(a) + 1)
        if (strncasecmp(a, "DSN=", 4) == 0) snprintf(dsn, sizeof dsn, "%s", a + 4);
    if (!dsn[0]) return 0;
    if (!SQLWritePrivateProfileString(dsn, "Driver", driver, "ODBC.INI")) return 0;
    for (a = attributes; *a; a += strlen(a) + 1) {
        char key[256], *eq;
        snprintf(key, sizeof key, "%s", a);
        eq = strchr(key, '=');
        if (!eq || strncasecmp(a, "DSN=", 4) == 0) continue;
        *eq = 0;
        SQLWritePrivateProfileString(dsn, key, strchr(a, '=') + 1, "ODBC.INI");
        if (strcasecmp(key, "DATAFILE") == 0)
            SQLWritePrivateProfileString(dsn, "Database", strchr(a, '=') + 1, "ODBC.INI");
    }
    return 1;
}
