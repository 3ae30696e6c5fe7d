/*
 * Stand-in for the "Prologue CRITERIA driver 32bit" ODBC driver (a database product's driver,
 * not to be had). Registered under that name in odbcinst.ini, it hands the work to Debian's
 * SQLite ODBC driver, each CRITERIA table being one SQLite file at the dbq path. That driver
 * reads the file from database=, not dbq=: SQLDriverConnect rewrites the key and calls the real
 * one; every other call goes straight to the SQLite driver this library is linked to.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* the ODBC types of this call, as sql.h declares them */
typedef short SQLRETURN, SQLSMALLINT;
typedef unsigned short SQLUSMALLINT;
typedef unsigned char SQLCHAR;
typedef void *SQLHDBC, *SQLHWND;
#define SQL_NTS (-3)

typedef SQLRETURN (*connect_fn)(SQLHDBC, SQLHWND, SQLCHAR *, SQLSMALLINT, SQLCHAR *, SQLSMALLINT, SQLSMALLINT *, SQLUSMALLINT);

SQLRETURN SQLDriverConnect(SQLHDBC hdbc, SQLHWND hwnd, SQLCHAR *in, SQLSMALLINT inLen,
                                   SQLCHAR *out, SQLSMALLINT outMax, SQLSMALLINT *outLen, SQLUSMALLINT completion)
{
    connect_fn real = (connect_fn)dlsym(RTLD_NEXT, "SQLDriverConnect");
    size_t len = inLen == SQL_NTS ? strlen((char *)in) : (size_t)inLen;
    char *conn = calloc(len + 16, 1), *p = conn;
    size_t i = 0;
    SQLRETURN ret;
    while (i < len) {
        if ((i == 0 || in[i - 1] == ';') && strncasecmp((char *)in + i, "dbq=", 4) == 0) {
            strcpy(p, "database="); p += 9; i += 4;
        } else {
            *p++ = (char)in[i++];
        }
    }
    ret = real(hdbc, hwnd, (SQLCHAR *)conn, SQL_NTS, out, outMax, outLen, completion);
    free(conn);
    return ret;
}
