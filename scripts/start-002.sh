#!/usr/bin/env bash
# Starts SolleVex (002) with the web stand-in (proxy) on 127.0.0.1:18081. Its Access stand-in is compiled in:
# esdata.mdb beside the exe is made from the schema and the sample rows on the first run.
set -euo pipefail
cd "$(dirname "$0")/.."
bash scripts/setup.sh
for p in stubs/WebStandIn/WebStandIn.vbproj 002_ProjectSolleVex/src/ProjectSolleVex.vbproj; do
    dotnet build "$p" -nologo -v:q
done
export LANG=en_IN.UTF-8 MONO_IOMAP=all FONTCONFIG_FILE="$PWD/scripts/fonts.conf"
mkdir -p run/002
mono stubs/WebStandIn/bin/Debug/net48/WebStandIn.exe 18081 run/002/web & web=$!
# A window manager maximizes the main window; evilwm leaves at once where the display has one.
evilwm -fn fixed 2>/dev/null & wm=$!
trap 'kill $wm $web 2>/dev/null' EXIT
until (exec 3<>/dev/tcp/127.0.0.1/18081) 2>/dev/null; do sleep 0.2; done
export http_proxy=http://127.0.0.1:18081 https_proxy=http://127.0.0.1:18081
cd 002_ProjectSolleVex/src/bin/Debug/net48
mono ProjectSolleVex.exe
