#!/usr/bin/env bash
# Starts the stand-ins from stubs/ (SQL Server on 127.0.0.1:14330, web server on 127.0.0.1:18080), then the program under Mono.
# Data stays in ${BZ_DATA:-$HOME/.bzerp}. Needs a display (on a machine without one: xvfb-run -a bash start.sh).
set -euo pipefail
cd "$(dirname "$0")"
data=${BZ_DATA:-$HOME/.bzerp}
mkdir -p "$data/sql" "$data/web"
# the version the upgrade stand-in offers: the program's own, so the start goes on (a tester edits it to try an upgrade)
[ -f "$data/web/upgrade.json" ] || echo '{ "IxdaFen": { "AppFileName": "IxdaFen.exe", "UpgradeZipName": "IxdaFen.zip", "Version": "1.0.0.0" } }' >"$data/web/upgrade.json"
dotnet build -nologo -v q 002_IxdaFen
dotnet build -c Release -nologo -v q stubs/SqlServer >/dev/null
dotnet build -c Release -nologo -v q stubs/WebServer >/dev/null
dotnet stubs/SqlServer/bin/Release/net10.0/SqlServerStandIn.dll --port 14330 --data "$data/sql" >"$data/sql.log" 2>&1 &
sqlpid=$!
dotnet stubs/WebServer/bin/Release/net10.0/WebServerStandIn.dll --port 18080 --data "$data/web" >"$data/web.log" 2>&1 &
webpid=$!
trap 'kill $sqlpid $webpid 2>/dev/null || true' EXIT
for port in 14330 18080; do
  for _ in $(seq 150); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done
done
cd 002_IxdaFen/bin/Debug/net48
MONO_IOMAP=all LANG=zh_CN.GB18030 mono IxdaFen.exe
