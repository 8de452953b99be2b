#!/bin/bash
# Starts 003: its window, or with the argument "crawl" a crawl of every active site with no window.
# It builds first, runs in the working folder $VALMEREX_HOME (default ~/valmerex) and starts the
# SQL Server stand-in (stubs/sqlserver) on that folder's database when nothing listens on its port.
repo=$(cd "$(dirname "$0")/.." && pwd)
out=$repo/003_valmerex/src/bin/Debug/net48
work=${VALMEREX_HOME:-$HOME/valmerex}
dotnet build "$repo/003_valmerex/src/valmerex.vbproj" -nologo -v q >/dev/null || exit 1
dotnet build "$repo/stubs/sqlserver/sqlserver.vbproj" -nologo -v q >/dev/null || exit 1
mkdir -p "$work/downloads"
# pg_xmlschema names the schema relative to the working folder
cp "$out/sitemap.xsd" "$work/"
if ! (echo >/dev/tcp/127.0.0.1/14330) 2>/dev/null; then
  nohup dotnet "$repo/stubs/sqlserver/bin/Debug/net10.0/sqlserver.dll" 14330 "$work/valmerex.db" "$repo/003_valmerex/src/valmerex_schema.sql" >"$work/sqlserver.log" 2>&1 &
  echo "SQL Server stand-in started, process $!"
  for i in $(seq 1 50); do (echo >/dev/tcp/127.0.0.1/14330) 2>/dev/null && break; sleep 0.2; done
fi
cd "$work" && MONO_IOMAP=all exec mono "$out/valmerex.exe" "$@"
