#!/bin/sh
# Builds the shim over MDB Tools' ODBC driver and registers it as the Access ODBC driver
# (see colattr.c). Needs the Debian packages odbc-mdbtools, unixodbc and unixodbc-dev. Run as root.
set -e
here=$(cd "$(dirname "$0")" && pwd)
odbcdir=/usr/lib/$(gcc -print-multiarch)/odbc
gcc -shared -fPIC -o /usr/local/lib/libmdbaccess.so "$here/colattr.c" \
    -L"$odbcdir" -Wl,--no-as-needed -l:libmdbodbcW.so -Wl,-rpath,"$odbcdir" -ldl
cat > /tmp/mdbaccess.ini <<INI
[Microsoft Access Driver (*.mdb)]
Description=MDB Tools, standing in for the Access driver
Driver=/usr/local/lib/libmdbaccess.so
DisableGetFunctions=1
INI
odbcinst -i -d -r -f /tmp/mdbaccess.ini >/dev/null
rm /tmp/mdbaccess.ini
