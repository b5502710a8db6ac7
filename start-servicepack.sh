#!/usr/bin/env bash
# Builds and starts the service pack window (under Xvfb where there is no display).
set -eu
cd "$(dirname "$0")"
dotnet build -nologo -v q 002_RPSServicePack/src/RPS_6_10_ServicePack.csproj
export MONO_IOMAP=all
exe=002_RPSServicePack/src/bin/Release/net48/RPS_6_10_ServicePack.exe
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a mono "$exe"; else exec mono "$exe"; fi
