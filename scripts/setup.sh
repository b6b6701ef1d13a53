#!/usr/bin/env bash
# Installs Debian's Mono (WinForms, SQLite, web), Xvfb, the Liberation fonts (scripts/fonts.conf) and evilwm, where they are missing.
set -euo pipefail
pkgs="mono-runtime libmono-system-windows-forms4.0-cil libmono-sqlite4.0-cil libmono-system-data4.0-cil
 libmono-system-data-datasetextensions4.0-cil libmono-system-net-http4.0-cil libmono-system-web4.0-cil
 libmono-system-web-extensions4.0-cil libmono-security4.0-cil ca-certificates-mono xvfb xauth fonts-liberation evilwm"
missing=""
for p in $pkgs; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
if [ -n "$missing" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing >/dev/null
fi
