#!/usr/bin/env bash
# Starts DorreTra (001) with its stand-ins: the SQL Server stand-in on 127.0.0.1:14330 and the web stand-in
# (proxy) on 127.0.0.1:18080. Data is kept under run/001. In the server dialog type: Server 127.0.0.1,14330,
# Database ESDATA, any user and password.
set -euo pipefail
cd "$(dirname "$0")/.."
bash scripts/setup.sh
for p in stubs/SqlServerStandIn/SqlServerStandIn.vbproj stubs/WebStandIn/WebStandIn.vbproj 001_ProjectDorreTraGSTRGartaRix/src/ProjectDorreTraGSTRGartaRix.vbproj; do
    dotnet build "$p" -nologo -v:q
done
export LANG=en_IN.UTF-8 MONO_IOMAP=all FONTCONFIG_FILE="$PWD/scripts/fonts.conf"
mkdir -p run/001
mono stubs/SqlServerStandIn/bin/Debug/net48/SqlServerStandIn.exe 14330 run/001/db & sql=$!
mono stubs/WebStandIn/bin/Debug/net48/WebStandIn.exe 18080 run/001/web & web=$!
# A window manager maximizes the main window; evilwm leaves at once where the display has one.
evilwm -fn fixed 2>/dev/null & wm=$!
trap 'kill $wm $sql $web 2>/dev/null' EXIT
for port in 14330 18080; do
    until (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null; do sleep 0.2; done
done
export http_proxy=http://127.0.0.1:18080 https_proxy=http://127.0.0.1:18080
cd 001_ProjectDorreTraGSTRGartaRix/src/bin/Debug/net48
mono ProjectDorreTraGSTRGartaRix.exe
