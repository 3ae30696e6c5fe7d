#!/bin/sh
# Builds the CRITERIA driver stand-in over Debian's SQLite ODBC driver (its folder depends on the
# machine's architecture) and writes odbcinst.ini, found through ODBCSYSINI (stubs/env.sh).
set -e
cd "$(dirname "$0")"
sqlite_odbc=/usr/lib/$(gcc -print-multiarch)/odbc
gcc -shared -fPIC -O2 -o libcriteria.so criteria.c -Wl,--no-as-needed "$sqlite_odbc/libsqlite3odbc.so" -Wl,-rpath,"$sqlite_odbc" -ldl
printf '[Prologue CRITERIA driver 32bit]\nDescription=CRITERIA stand-in over SQLite\nDriver=%s/libcriteria.so\n' "$(pwd)" > odbcinst.ini
