#!/bin/sh
# Installs what the program, the library and their tests need on a Debian machine, and builds and
# registers the stand-ins of stubs/ that are not .NET projects. Run as root.
set -e
apt-get update -qq
DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete xvfb xauth mdbtools odbc-mdbtools \
    unixodbc unixodbc-dev gcc >/dev/null
"$(dirname "$0")/stubs/odbc-mdb/install.sh"
