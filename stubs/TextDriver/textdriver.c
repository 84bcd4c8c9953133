/*
 * Stand-in for the Microsoft text ODBC driver, which can't be had on this machine. It adds only
 * SQLDriverConnect: that reads dbq (the folder of the text files), makes every .txt and .csv file
 * in it a table named by its file name (columns from the first line, comma separated, double
 * quotes around text, as the text driver's defaults are) in a temporary SQLite database, and
 * hands the connection on to Debian's SQLite ODBC driver with the CSV tables of
 * libsqlite3-mod-csvtable. Every other ODBC call is the SQLite driver's own (this library is
 * linked with it). build.sh builds it and registers it under the Microsoft driver's name.
 */
#include <stdio.h>
#include <dirent.h>
#include <dlfcn.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>
#include <sql.h>
#include <sqlext.h>
#include <sqlite3.h>

typedef SQLRETURN (*DriverConnect)(SQLHDBC, SQLHWND, SQLCHAR *, SQLSMALLINT, SQLCHAR *,
                                   SQLSMALLINT, SQLSMALLINT *, SQLUSMALLINT);

/* Copies the value of dbq= from the connection string into folder, without a trailing slash. */
static void find_folder(const char *in, char *folder, size_t size)
{
    const char *p = in;
    folder[0] = '\0';
    for (; *p; p++) {
        if ((p == in || p[-1] == ';') && strncasecmp(p, "dbq=", 4) == 0) {
            size_t n = strcspn(p + 4, ";");
            if (n >= size) n = size - 1;
            memcpy(folder, p + 4, n);
            folder[n] = '\0';
            break;
        }
    }
    size_t n = strlen(folder);
    while (n > 1 && (folder[n - 1] == '/' || folder[n - 1] == '\\')) folder[--n] = '\0';
}

static int is_text_file(const char *name)
{
    const char *dot = strrchr(name, '.');
    return dot && (strcasecmp(dot, ".txt") == 0 || strcasecmp(dot, ".csv") == 0);
}

/* Writes a CSV table for each text file of folder into the SQLite database at path. */
static int make_tables(const char *path, const char *folder)
{
    sqlite3 *db;
    DIR *dir = opendir(folder);
    struct dirent *entry;
    int rc = sqlite3_open(path, &db);
    if (rc == SQLITE_OK) {
        sqlite3_enable_load_extension(db, 1);
        rc = sqlite3_load_extension(db, CSVTABLE, 0, 0);
    }
    while (rc == SQLITE_OK && dir && (entry = readdir(dir)) != 0) {
        if (!is_text_file(entry->d_name)) continue;
        char *sql = sqlite3_mprintf("CREATE VIRTUAL TABLE \"%w\" USING csvtable('%q/%q', 1, 0, ',', '\"')",
                                    entry->d_name, folder, entry->d_name);
        rc = sqlite3_exec(db, sql, 0, 0, 0);
        sqlite3_free(sql);
    }
    if (dir) closedir(dir);
    sqlite3_close(db);
    return rc;
}

SQLRETURN SQL_API SQLDriverConnect(SQLHDBC hdbc, SQLHWND hwnd, SQLCHAR *in, SQLSMALLINT inLength,
                                   SQLCHAR *out, SQLSMALLINT outMax, SQLSMALLINT *outLength,
                                   SQLUSMALLINT completion)
{
    char text[4096], folder[4096], path[] = "/tmp/textdriver-XXXXXX", connect[8192];
    size_t n = inLength == SQL_NTS ? strlen((char *) in) : (size_t) inLength;
    if (n >= sizeof text) n = sizeof text - 1;
    memcpy(text, in, n);
    text[n] = '\0';
    find_folder(text, folder, sizeof folder);

    int fd = mkstemp(path);
    if (fd < 0) return SQL_ERROR;
    close(fd);
    SQLRETURN rc = SQL_ERROR;
    void *sqlite = dlopen(SQLITEODBC, RTLD_NOW);
    DriverConnect next = sqlite ? (DriverConnect) dlsym(sqlite, "SQLDriverConnect") : 0;
    if (next && make_tables(path, folder) == SQLITE_OK) {
        snprintf(connect, sizeof connect, "Database=%s;LoadExt=%s;", path, CSVTABLE);
        rc = next(hdbc, hwnd, (SQLCHAR *) connect, SQL_NTS, out, outMax, outLength, completion);
    }
    /* The SQLite driver holds the database open, so its file can go at once. */
    unlink(path);
    return rc;
}
