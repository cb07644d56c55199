#!/usr/bin/env bash
# 試験の実行：PostgreSQL（stubs/db_start.sh）と Xvfb を必要なら起動し、ビルドして dotnet test（Mono）。
set -euo pipefail
cd "$(dirname "$0")/.."
bash stubs/db_start.sh >/dev/null
if [ -z "${DISPLAY:-}" ] || ! xdpyinfo >/dev/null 2>&1; then
    export DISPLAY=:99
    xdpyinfo >/dev/null 2>&1 || { Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 & sleep 2; }
fi
export MONO_IOMAP=all
dotnet test tests/H0591MHA.Tests.vbproj -v q --nologo 2>&1 | grep -v "warning BC"
