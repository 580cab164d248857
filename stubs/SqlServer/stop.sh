#!/usr/bin/env bash
# Stops the SQL Server stand-in that start.sh started, by the process id in out/SqlServer/standin.pid.
cd "$(dirname "$0")/../.."
pidfile=out/SqlServer/standin.pid
[[ -f $pidfile ]] || exit 0
kill "$(cat "$pidfile")" 2>/dev/null || true
rm -f "$pidfile"
