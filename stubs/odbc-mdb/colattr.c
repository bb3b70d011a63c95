/*
 * Stand-in for Microsoft's Access ODBC driver, which this machine does not have: MDB Tools' driver
 * (libmdbodbcW.so) does the work, and install.sh registers it as "Microsoft Access Driver (*.mdb)".
 * This shim mends one defect of MDB Tools 1.0.0: its SQLColAttributesW gives a column name's length
 * in characters where the caller reads bytes, so names come back cut in half. Only
 * SQLColAttributeW is exported here; every other call resolves to MDB Tools' driver.
 */
#include <dlfcn.h>
#include <sql.h>
#include <sqlext.h>

typedef SQLRETURN (*col_attributes_fn)(SQLHSTMT, SQLUSMALLINT, SQLUSMALLINT, SQLPOINTER,
                                       SQLSMALLINT, SQLSMALLINT *, SQLLEN *);

SQLRETURN SQL_API SQLColAttributeW(SQLHSTMT hstmt, SQLUSMALLINT column, SQLUSMALLINT field,
                                   SQLPOINTER text, SQLSMALLINT text_size, SQLSMALLINT *text_length,
                                   SQLLEN *number)
{
    static col_attributes_fn driver_col_attributes;
    if (!driver_col_attributes)
        driver_col_attributes = (col_attributes_fn)dlsym(dlopen("libmdbodbcW.so", RTLD_NOW), "SQLColAttributesW");
    int is_name = field == SQL_DESC_NAME || field == SQL_COLUMN_NAME;
    SQLRETURN rc = driver_col_attributes(hstmt, column, is_name ? SQL_COLUMN_NAME : field,
                                         text, text_size, text_length, number);
    if (is_name && text_length)
        *text_length *= 2;
    return rc;
}
