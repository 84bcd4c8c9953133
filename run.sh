#!/usr/bin/env bash
# ./run.sh test   installs the Debian packages, builds everything and runs the tests
# ./run.sh start  installs and builds the same, starts the SQL Server stand-in and then BraneRa
set -euo pipefail
cd "$(dirname "$0")"

packages="mono-devel libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil xvfb xauth gss-ntlmssp
          unixodbc unixodbc-dev libsqliteodbc libsqlite3-mod-csvtable libsqlite3-dev gcc"
missing=$(for p in $packages; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing >/dev/null
fi

stubs/TextDriver/build.sh
export ODBCSYSINI=$PWD/stubs/TextDriver/build NTLM_USER_FILE=$PWD/stubs/SqlServer/ntlm-user MONO_IOMAP=all
on_display() { if [ -n "${DISPLAY:-}" ]; then "$@"; else xvfb-run -a "$@"; fi; }

case "${1:-}" in
    test)
        dotnet build BraneRa.slnx -nologo -v q
        on_display dotnet test tests/BraneRa.Tests --no-build
        ;;
    start)
        dotnet build src/BraneRa.vbproj -nologo -v q
        dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v q
        mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe --data data --create BraneRa --schema src/Database/Destination.sql &
        server=$!
        trap 'kill $server' EXIT
        sleep 2
        echo "In BraneRa's Destination tab, type Server: localhost and Database: BraneRa"
        on_display mono src/bin/Debug/net48/BraneRa.exe
        ;;
    *)
        echo "usage: $0 test|start" >&2
        exit 2
        ;;
esac
