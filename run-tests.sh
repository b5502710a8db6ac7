#!/usr/bin/env bash
# Builds every project and runs all tests under Mono on a virtual display.
# Installs what it needs on a clean Debian machine (mono-devel, xvfb, fonts-liberation for Arial).
set -eu
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! dpkg -s fonts-liberation >/dev/null 2>&1; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-devel xvfb fonts-liberation >/dev/null
fi
export MONO_IOMAP=all
TESTS="001_NETViperLegacy/tests/NETViperLegacy.Tests.vbproj 002_RPSServicePack/tests/RPSServicePack.Tests.csproj"
for p in $TESTS; do dotnet build -nologo -v q "$p"; done
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
log=$(mktemp)
for p in $TESTS; do
    dll="$(dirname "$p")/bin/Release/net48/$(basename "${p%.*}").dll"
    if [ -z "${DISPLAY:-}" ]; then
        xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "$dll" -noshadow -parallel none | tee -a "$log" || true
    else
        mono "$runner" "$dll" -noshadow -parallel none | tee -a "$log" || true
    fi
done
# Each assembly prints "Total: N, Errors: E, Failed: F, Skipped: S" (only "Total: 0" when it has none).
grep -o 'Total: .*' "$log" | tr -d ',' |
    awk '{t+=$2; f+=$4+$6; s+=$8} END {printf "%d passed, %d failed, %d skipped\n", t-f-s, f, s; exit (f > 0)}'
