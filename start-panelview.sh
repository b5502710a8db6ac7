#!/usr/bin/env bash
# Builds the example host and opens the panel window for the sample panel account, as the
# built-in operator (under Xvfb where there is no display). The sample installation lives in
# /var/tmp/rps-example: registry HKLM\SOFTWARE\Ixdalin\RPS\Setup points there, and its database
# is made from the library's schema plus stubs/SampleData/Sample.sql on first use.
set -eu
cd "$(dirname "$0")"
command -v sqlite3 >/dev/null || { apt-get update -qq; DEBIAN_FRONTEND=noninteractive apt-get install -y -qq sqlite3 >/dev/null; }
dotnet build -nologo -v q 001_NETViperLegacy/host/RAMVMain.vbproj
rps=/var/tmp/rps-example
panel='{5A3E0C1D-8F21-4B6A-9C3E-7D2F1A6B0001}'
mkdir -p "$rps/Database" "$rps/PegDefs" "$rps/Logs"
[ -f "$rps/PegDefs/9412.peg" ] || cp stubs/SampleData/9412.peg "$rps/PegDefs/"
cp stubs/SampleData/RPS.ico "$rps/"
printf '[Installation]\nRelease=6.10\nMajor=6\nMinor=10\nBuild=1\n' > "$rps/RPS.sys"
if [ ! -f "$rps/Database/RPS.db" ]; then
    cat 001_NETViperLegacy/src/Database/RPS.sql stubs/SampleData/Sample.sql | sqlite3 "$rps/Database/RPS.db"
    cp stubs/SampleData/Example.dat "$rps/Database/$panel.dat"
fi
# The panel at the other end of the line (the communication stand-in): its data and event log.
if [ ! -d "$rps/Panels/5550100" ]; then
    mkdir -p "$rps/Panels/5550100"
    cp stubs/SampleData/Example.dat "$rps/Panels/5550100/panel.dat"
    cp stubs/SampleData/PanelEvents.txt "$rps/Panels/5550100/events.txt"
fi
cat > "$rps/setup.reg.cs" <<EOF
class P { static void Main() { var k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Ixdalin\RPS\Setup");
  k.SetValue("RPSPath", "$rps"); k.SetValue("PIFDataDir", "$rps/Database"); k.SetValue("Icon", "$rps/RPS.ico"); } }
EOF
mcs -out:"$rps/setup.reg.exe" "$rps/setup.reg.cs" && mono "$rps/setup.reg.exe"
export MONO_IOMAP=all WINDIR="$rps"
exe=001_NETViperLegacy/host/bin/Release/net48/RAMVMain.exe
args=("{00000000-0000-0000-0000-000000000001}" "$panel")
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a -s "-screen 0 1280x1024x24" mono "$exe" "${args[@]}"; else exec mono "$exe" "${args[@]}"; fi
