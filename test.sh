#!/usr/bin/env bash
# Builds the three parts, stubs/ and the tests, and runs all tests under Mono (installs Debian's
# mono-complete, xvfb and xauth when missing). The xunit results go to out/results.xml.
set -eu
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v xauth >/dev/null; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete xvfb xauth >/dev/null
fi
dotnet build AdvForm.slnx -nologo -v q -clp:ErrorsOnly
mkdir -p out
export MONO_IOMAP=all
xvfb-run -a mono "$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/bin/Debug/net48/Tests.dll -xml out/results.xml "$@"
