#!/usr/bin/env bash
# Builds the three parts, stubs/ and the tests, and runs all tests under Mono (installs Debian's
# mono-complete, xvfb and xauth when missing). The xunit results go to out/results.xml. Starts the SQL Server
# stand-in (the editor's database) when nothing listens on 127.0.0.1:14330 (.ci/run starts it itself), and stops it after.
set -eu
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v xauth >/dev/null; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete xvfb xauth >/dev/null
fi
dotnet build AdvForm.slnx -nologo -v q -clp:ErrorsOnly
mkdir -p out
if ! (exec 3<>/dev/tcp/127.0.0.1/14330) 2>/dev/null; then
  bash stubs/SqlServer/start.sh
  trap 'bash stubs/SqlServer/stop.sh' EXIT
fi
export MONO_IOMAP=all
xvfb-run -a mono "$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/bin/Debug/net48/Tests.dll -xml out/results.xml "$@"
