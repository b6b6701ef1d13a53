#!/usr/bin/env bash
# Builds everything and runs both programs' tests under Xvfb (the README's test command).
set -euo pipefail
cd "$(dirname "$0")/.."
export LANG=en_IN.UTF-8 MONO_IOMAP=all FONTCONFIG_FILE="$PWD/scripts/fonts.conf"
dotnet build GstUpload.slnx -nologo -v:q
for t in tests/*/*.Tests.vbproj; do
    xvfb-run -a dotnet test "$t" --no-build -nologo
done
