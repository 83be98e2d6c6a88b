/*
 * Stand-in for Windows ODBCCP32 (the ODBC installer): SQLConfigDataSource, as
 * declared by pelmeDex (Conexion.vb, CrearODBCparaPZ). It hands the work to
 * unixODBC's installer library libodbcinst, so user DSNs land where unixODBC
 * keeps them ($ODBCINI or ~/.odbc.ini) and system DSNs in
 * $ODBCSYSINI/odbc.ini. Mono maps "ODBCCP32.DLL" to this library through
 * pelmeDex.dll.config.
 *
 * Requests: 1 ODBC_ADD_DSN, 2 ODBC_CONFIG_DSN, 3 ODBC_REMOVE_DSN, and 4, 5, 6
 * the same for system DSNs. Attributes are "key=value" strings, each ending
 * in a NUL, the list ending in an empty string; "DSN=" names the data source
 * and the others are written into it together with Driver=<driver name>.
 * Returns 1 on success and 0 on failure, as the Windows BOOL.
 *
 * Mono 6.8 cuts a String at its first Chr(0) when it marshals it to char*,
 * so a VB caller has to pass the attributes as a Byte() (UTF-8 bytes ending
 * in two NULs) for more than the first pair to arrive here.
 */
#include <string.h>
#include <strings.h>
#include <stdlib.h>
#include <odbcinst.h>

BOOL INSTAPI SQLConfigDataSource(HWND hwnd, WORD request, LPCSTR driver, LPCSTR attrs)
{
    const char *p;
    char *dsn = NULL;
    UWORD old_mode;
    int ok = 1;
    (void)hwnd;

    if (request < ODBC_ADD_DSN || request > ODBC_REMOVE_SYS_DSN || !attrs)
        return 0;
    for (p = attrs; *p; p += strlen(p) + 1)
        if (strncasecmp(p, "DSN=", 4) == 0 && !dsn)
            dsn = strdup(p + 4);
    if (!dsn || !*dsn) {
        free(dsn);
        return 0;
    }

    SQLGetConfigMode(&old_mode);
    SQLSetConfigMode(request >= ODBC_ADD_SYS_DSN ? ODBC_SYSTEM_DSN : ODBC_USER_DSN);
    if (request == ODBC_REMOVE_DSN || request == ODBC_REMOVE_SYS_DSN) {
        ok = SQLRemoveDSNFromIni(dsn);
    } else {
        if (request == ODBC_ADD_DSN || request == ODBC_ADD_SYS_DSN)
            ok = driver && SQLWriteDSNToIni(dsn, driver);  /* replaces any old one */
        else if (driver && *driver)
            ok = SQLWritePrivateProfileString(dsn, "Driver", driver, "odbc.ini");
        for (p = attrs; ok && *p; p += strlen(p) + 1) {
            const char *eq = strchr(p, '=');
            char *key;
            if (!eq || strncasecmp(p, "DSN=", 4) == 0)
                continue;
            key = strndup(p, eq - p);
            ok = SQLWritePrivateProfileString(dsn, key, eq + 1, "odbc.ini");
            free(key);
        }
    }
    SQLSetConfigMode(old_mode);
    free(dsn);
    return ok ? 1 : 0;
}
