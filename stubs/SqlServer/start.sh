#!/usr/bin/env bash
# Starts the SQL Server stand-in (SqlServerStandIn.exe under Mono) in the background on 127.0.0.1:PORT (default
# 14330, the port in 002's App.config) unless something listens there already. Its database is
# out/SqlServer/AdvForm.db, made from 002's DATA/AdvFormEditor.sql when new; its process id goes to
# out/SqlServer/standin.pid (stop.sh stops it). Installs Debian's mono-complete when missing, builds the stand-in,
# and waits until it listens.
set -eu
cd "$(dirname "$0")/../.."
port=${1:-14330}
dir=out/SqlServer
listening() { (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; }
listening && exit 0
if ! command -v mono >/dev/null; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete >/dev/null
fi
dotnet build stubs/SqlServer/SqlServerStandIn.vbproj -nologo -v q -clp:ErrorsOnly >/dev/null
mkdir -p "$dir"
nohup mono stubs/SqlServer/bin/Debug/net48/SqlServerStandIn.exe "$port" "$dir/AdvForm.db" \
  002_AdvFormEditor/src/DATA/AdvFormEditor.sql >"$dir/standin.log" 2>&1 &
echo $! >"$dir/standin.pid"
for _ in $(seq 50); do listening && exit 0; sleep 0.2; done
echo "The SQL Server stand-in did not start on port $port: see $dir/standin.log" >&2
exit 1
