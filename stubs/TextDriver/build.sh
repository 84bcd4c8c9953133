#!/usr/bin/env bash
# Builds the text driver stand-in for this machine's architecture into stubs/TextDriver/build and
# writes an odbcinst.ini there that registers it; point ODBCSYSINI at that folder.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
arch=$(gcc -print-multiarch)
odbc=/usr/lib/$arch/odbc
mkdir -p "$here/build"
gcc -shared -fPIC -O2 -o "$here/build/libtextdriver.so" "$here/textdriver.c" \
    -DCSVTABLE="\"/usr/lib/$arch/libsqlite3_mod_csvtable.so\"" -DSQLITEODBC="\"$odbc/libsqlite3odbc.so\"" \
    -Wl,--no-as-needed -L"$odbc" -l:libsqlite3odbc.so -Wl,-rpath,"$odbc" -lsqlite3 -ldl
printf '[Microsoft Text-Treiber (*.txt; *.csv)]\nDriver=%s\n' "$here/build/libtextdriver.so" > "$here/build/odbcinst.ini"
